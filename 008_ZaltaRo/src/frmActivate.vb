' Runs a multi-step activation wizard that collects a license code and contact details, then
' records the activation on the computer, a hardware dongle or a ResponseCard receiver. The
' constructor loads translated captions, saved user details and the list of detected devices. Next
' and Back walk ChangeStep through panels 1 to 5, and once Next shows the Finish caption it calls
' ActivateLicense instead. Online activation goes through GetPage, which sends the form fields as
' a query string and checks the returned page title; phone activation compares the typed number
' with GenerateActivationCode for a random key shown in step 5. On success the license record is
' written to the chosen device, the contact details are saved through SaveUserInformation and the
' form closes.
Imports System.Xml
Imports System.Net
Imports System.IO
Imports System.Text

Partial Class frmActivate

    ''' <summary>
    ''' True only while GetPage is waiting on the server; btnNext, btnBack and btnCancel exit early
    ''' and the Closing handler cancels while it is set, so the wizard cannot move or close
    ''' mid-request.
    ''' </summary>
    Private m_bOnHold As Boolean

    ''' <summary>
    ''' Language.InitLanguage runs before InitializeComponent and SetFormText so that DISPLAYTEXT is
    ''' filled before any caption is read. Back starts disabled because step 1 is the first panel.
    ''' CheckUserInformation refills the fields and proxy info from user.xml, and
    ''' CheckStorageDevices fills cboDevice, which ChangeStep, CheckOptions and ActivateLicense read
    ''' later.
    ''' </summary>
    Public Sub New()
        Language.InitLanguage()
        InitializeComponent()
        SetFormText()
        btnBack.Enabled = False
        CheckUserInformation()
        CheckStorageDevices()
    End Sub

#Region " Form Stuff "

    ''' <summary>
    ''' Copies each caption from the DISPLAYTEXT table by key. Some keys feed two controls (the
    ''' phone and web method captions and the license code label each appear twice), so changing one
    ''' translation changes both controls.
    ''' </summary>
    Private Sub SetFormText()
        lblStorageDevice.Text = DISPLAYTEXT.Item("Activate-MultipleStorageFnd")
        optPhone.Text = DISPLAYTEXT.Item("Activate-ByPhone")
        optOnline.Text = DISPLAYTEXT.Item("Activate-ByWeb")
        label1.Text = DISPLAYTEXT.Item("Activate-ChooseActMethod")
        lblEvaluate.Text = DISPLAYTEXT.Item("Activate-WhatisEvalMode")
        optPurchase.Text = DISPLAYTEXT.Item("Activate-PurchasedLic")
        optAuthor.Text = DISPLAYTEXT.Item("Activate-AuthorContent")
        optEvaluate.Text = DISPLAYTEXT.Item("Activate-Evaluate")
        Label2.Text = DISPLAYTEXT.Item("Activate-ChooseOpt")
        Label12.Text = DISPLAYTEXT.Item("Activate-AllFieldsReq")
        Label17.Text = DISPLAYTEXT.Item("Activate-Country")
        Label9.Text = DISPLAYTEXT.Item("Activate-LicCode")
        Label8.Text = DISPLAYTEXT.Item("Activate-Postal")
        Label7.Text = DISPLAYTEXT.Item("Activate-Organization")
        Label6.Text = DISPLAYTEXT.Item("Activate-Email")
        Label5.Text = DISPLAYTEXT.Item("Activate-Phone")
        Label4.Text = DISPLAYTEXT.Item("Activate-Name") & " "
        lblDongle.Text = DISPLAYTEXT.Item("Activate-WhatisDongle")
        optCode.Text = DISPLAYTEXT.Item("Activate-HaveLicCode")
        optDongle.Text = DISPLAYTEXT.Item("Activate-HaveDongle")
        Label3.Text = DISPLAYTEXT.Item("Activate-FilloutInfo")
        lblPrivacy.Text = DISPLAYTEXT.Item("Activate-Privacy")
        Label18.Text = DISPLAYTEXT.Item("Activate-ClickFinish")
        Label19.Text = DISPLAYTEXT.Item("Activate-Welcome")
        Label10.Text = DISPLAYTEXT.Item("Activate-ByWeb")
        Label16.Text = DISPLAYTEXT.Item("Activate-EntActCode")
        GroupBox2.Text = DISPLAYTEXT.Item("Activate-ActCode")
        Label15.Text = DISPLAYTEXT.Item("Activate-KeyCode")
        Label13.Text = DISPLAYTEXT.Item("Activate-LicCode")
        Label11.Text = DISPLAYTEXT.Item("Activate-ByPhone")
        Label14.Text = DISPLAYTEXT.Item("Activate-CallToActivate")
        btnNext.Text = DISPLAYTEXT.Item("Next")
        btnBack.Text = DISPLAYTEXT.Item("Back")
        btnCancel.Text = DISPLAYTEXT.Item("Cancel")

        'other
        Me.Text = "DraleZa - " & DISPLAYTEXT.Item("Activate")
        chkProxy.Text = DISPLAYTEXT.Item("Activate-UseProxy")
        btnProxy.Text = DISPLAYTEXT.Item("Activate-Settings")
    End Sub

    ''' <summary>
    ''' Moves between the wizard panels, forward 1 to 2 to 3 and then to 4 (online) or 5 (phone),
    ''' and back along the reverse path, keeping exactly one panel visible. Dongle and receiver
    ''' presence is read again on each call, so the option rules at the end match what is plugged in
    ''' at that moment.
    ''' </summary>
    Private Sub ChangeStep(ByVal Foward As Boolean)
        Dim DonglePresent As Boolean, RIPresent As Boolean, Result As Boolean
        'Device information
        DonglePresent = m_oHaspKey.CheckHasp
        RIPresent = False
        If Not m_oRIAPI Is Nothing Then
            If m_oRIAPI.Count > 0 Then RIPresent = True
        End If
        ' Randomize seeds Rnd so that the phone activation key drawn for step 5 differs from run
        ' to run.
        Randomize()
        'Move to next step
        If Foward = True Then
            If pnlStep1.Visible Then
                pnlStep1.Visible = False : pnlStep2.Visible = True : btnBack.Enabled = True
            ElseIf pnlStep2.Visible Then
                ' Leaving step 2 runs CheckOptions, which fills, locks or clears the license code
                ' boxes for the chosen option before step 3 shows them.
                CheckOptions(DonglePresent)
                pnlStep2.Visible = False : pnlStep3.Visible = True
            ElseIf pnlStep3.Visible Then
                ' When VerifyFields finds a problem it has already shown the message, and step 3
                ' stays visible.
                Result = VerifyFields()
                If Result Then
                    ' The Finish caption is what btnNext_Click tests to call ActivateLicense
                    ' instead of ChangeStep, which is why both back branches from steps 4 and 5
                    ' restore the Next caption.
                    pnlStep3.Visible = False : btnNext.Text = DISPLAYTEXT("Finish")
                    If optOnline.Checked Then
                        pnlStep4.Visible = True
                    Else
                        lblCode.Text = txtLC1.Text & "-" & txtLC2.Text & "-" & txtLC3.Text & "-" & txtLC4.Text
                        ' Rnd returns a value in [0,1), so Int(Rnd*9000)+1000 gives a four-digit
                        ' key from 1000 to 9999; for example Rnd 0.5 gives 4500 + 1000 = 5500.
                        ' GenerateActivationCode reads this label back, so the key shown here must
                        ' stay unchanged until Finish.
                        lblKey.Text = Int((Rnd() * 9000)) + 1000
                        pnlStep5.Visible = True
                    End If
                End If
            End If
        Else
            If pnlStep5.Visible Then
                pnlStep5.Visible = False : pnlStep3.Visible = True : btnNext.Text = DISPLAYTEXT("Next")
            ElseIf pnlStep4.Visible Then
                pnlStep4.Visible = False : pnlStep3.Visible = True : btnNext.Text = DISPLAYTEXT("Next")
            ElseIf pnlStep3.Visible Then
                pnlStep3.Visible = False : pnlStep2.Visible = True
            ElseIf pnlStep2.Visible Then
                pnlStep2.Visible = False : pnlStep1.Visible = True : btnBack.Enabled = False
            End If
        End If
        ' When a dongle or receiver exists and something other than the computer (index 0) is
        ' selected, step 2 is forced to the purchased-license option and the author and evaluate
        ' options are disabled; otherwise those two are enabled again.
        If (DonglePresent Or RIPresent) And cboDevice.SelectedIndex > 0 Then
            If pnlStep2.Visible Then
                optPurchase.Enabled = True : optPurchase.Checked = True
                optAuthor.Enabled = False : optEvaluate.Enabled = False
            End If
        Else
            optAuthor.Enabled = True : optEvaluate.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Index 0 is always the computer entry, which is what ChangeStep's SelectedIndex &gt; 0 test
    ''' relies on. The receiver entry is added before the dongle entry, so their indexes depend on
    ''' which devices were found; ActivateLicense and CheckOptions therefore compare item text
    ''' rather than indexes. The device label and list stay hidden when only the computer is
    ''' available.
    ''' </summary>
    Private Sub CheckStorageDevices()
        Dim Detected As Boolean = False
        cboDevice.Items.Clear()
        cboDevice.Items.Add(DISPLAYTEXT.Item("Activate-Computer"))
        If Not m_oRIAPI Is Nothing Then
            ' With OrElse, Enumerate is called only when Count is zero.
            If m_oRIAPI.Count > 0 OrElse m_oRIAPI.Enumerate > 0 Then
                Detected = True
                cboDevice.Items.Add("ResponseCard " & DISPLAYTEXT.Item("Activate-Receiver"))
            End If
        End If
        If m_oHaspKey.CheckHasp() = True Then
            Detected = True
            cboDevice.Items.Add(DISPLAYTEXT.Item("Activate-HardwareDongle"))
        End If
        cboDevice.SelectedIndex = 0
        lblStorageDevice.Visible = Detected
        cboDevice.Visible = Detected
    End Sub

    ''' <summary>
    ''' Confirms the activation first (online through GetPage or by phone against
    ''' GenerateActivationCode) and only then builds the license record and stores it on the device
    ''' chosen in cboDevice. On failure a message is shown and the wizard stays open on the final
    ''' step.
    ''' </summary>
    Private Sub ActivateLicense(ByVal UseWeb As Boolean)
        Dim Success As Boolean = False
        Dim ExpDate As Date
        Dim LicCode As CodeInfo
        Dim SInst As String, SAct As String, SExp As String, SLic As String, SExe As String, CAct As String, KExp As String
        Dim lstrSerialNumber As String
        Dim lstrUserArea As String
        If UseWeb Then
            ' The server address is held DES-encrypted and decrypted only for this call; GetPage
            ' appends its own query string to it.
            If GetPage(DES.Decrypt("00F403C5132B5515C0E874D86A199BDBDEDA12C9C1B27BBF0B46F5F22E07BCA2C")) Then
                Success = True
            Else
                MessageBox.Show(DISPLAYTEXT.Item("Activate-MsgActFailed"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            ' Val turns the typed text into a number, so surrounding spaces and leading zeros do
            ' not matter, and text that does not start with digits counts as 0.
            If GenerateActivationCode() = Val(txtActivation.Text) Then
                Success = True
            Else
                MessageBox.Show(DISPLAYTEXT.Item("Activate-MsgInvalidActCode"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        If Success Then
            ' SLic is the 16-character code without dashes; the receiver branch below slices it by
            ' character position.
            SLic = txtLC1.Text & txtLC2.Text & txtLC3.Text & txtLC4.Text
            LicCode = ReadLicenseCode(SLic)
            'Now
            SInst = Now.ToShortDateString
            SAct = Now.Month.ToString & "/" & Now.Day.ToString & "/" & Now.Year.ToString
            SExe = Now.ToShortDateString
            CAct = Now.Month.ToString & "/" & Now.Day.ToString & "/" & Now.Year.ToString
            'Expiration
            If LicCode.TrialDays > 0 Then
                'Expire date
                ExpDate = DateAdd(DateInterval.Day, Convert.ToDouble(LicCode.TrialDays), Convert.ToDateTime(SInst))
                ' The expiry is today plus TrialDays; for example, 30 trial days counted from the
                ' tenth of March gives the ninth of April. SExp keeps the short date form for the
                ' receiver, and KExp is the month/day/year form placed in the dongle and file
                ' records.
                SExp = ExpDate.ToShortDateString
                KExp = ExpDate.Month.ToString & "/" & ExpDate.Day.ToString & "/" & ExpDate.Year.ToString
            Else
                ' A dash marks a license with no trial period; the receiver branch then keeps its
                ' all-zero user area.
                SExp = "-"
            End If
            ' The dongle is written only when it is both the selected device and still answered by
            ' CheckHasp. The record is comma-separated: identifier, license code, the two
            ' activation dates and the expiry.
            If cboDevice.SelectedItem = DISPLAYTEXT.Item("Activate-HardwareDongle") And m_oHaspKey.CheckHasp = True Then
                m_oHaspKey.WriteLicense(GetIdentifier(True) & "," & SLic & "," & SAct & "," & CAct & "," & KExp)
            ElseIf Not m_oRIAPI Is Nothing AndAlso cboDevice.SelectedItem = "ResponseCard " & DISPLAYTEXT.Item("Activate-Receiver") AndAlso m_oRIAPI.Count > 0 Then
                'Serial Number
                lstrSerialNumber = m_oRIAPI.SerialNumber(0)
                'Key Expiration Day
                lstrUserArea = "0000000000"
                ' The user area starts as ten zeros and is replaced by the converted activation
                ' and expiry dates only for trial licenses. The value written to receiver 0 is its
                ' serial number, then license code characters 4 to 8, then character 3, then the
                ' user area, and GenKey of that same string is passed alongside it.
                If LicCode.TrialDays > 0 Then
                    lstrUserArea = ConvertReceiverDate(SExe, False) & ConvertReceiverDate(SExp, False)
                End If
                'Login ID and License Type
                m_oRIAPI.SetUserArea(0, lstrSerialNumber & SLic.Substring(3, 5) & SLic.Substring(2, 1) & lstrUserArea, GenKey(lstrSerialNumber & SLic.Substring(3, 5) & SLic.Substring(2, 1) & lstrUserArea))
            Else
                ' appdata.dat is left hidden by a previous activation, so its attributes are reset
                ' to Normal before it is opened for writing, and an empty file is created if none
                ' exists.
                If File.Exists(COMMONAPPDATA & "\appdata.dat") Then File.SetAttributes(COMMONAPPDATA & "\appdata.dat", FileAttributes.Normal)
                If File.Exists(COMMONAPPDATA & "\appdata.dat") = False Then File.Create(COMMONAPPDATA & "\appdata.dat").Close()
                ' The StreamWriter overwrites the file with one DES-encrypted record in the same
                ' comma layout as the dongle record, but built from GetIdentifier(False).
                With New StreamWriter(COMMONAPPDATA & "\appdata.dat")
                    .Write(DES.Encrypt(GetIdentifier(False) & "," & SLic & "," & SAct & "," & CAct & "," & KExp))
                    .Close()
                End With
                ' The file is hidden again after each write.
                File.SetAttributes(COMMONAPPDATA & "\appdata.dat", FileAttributes.Hidden)
            End If
            ' The contact details are saved only after a successful activation, and m_bSuccess
            ' records that success before the form closes.
            Call SaveUserInformation()
            m_bSuccess = True
            MessageBox.Show(DISPLAYTEXT.Item("Activate-MsgThankYou"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sends the registration fields to the activation server and returns True only when the 15
    ''' characters before the response's closing title tag match the expected marker. While it runs,
    ''' it sets m_bOnHold, shows a wait cursor and advances a progress bar through 0, 1, 3, 5, 8 and
    ''' 10. After the Try block it resets all three, whether the request succeeded or not.
    ''' </summary>
    Private Function GetPage(ByVal url As String) As Boolean
        Dim strResult As String, buff(256) As Char, read As Integer = 0, text As String
        Dim encode As System.Text.Encoding
        Dim HostInfo As IPHostEntry, GetRequest As WebRequest, Response As WebResponse = Nothing
        Dim objUserSettings As frmProxySettings, Stream As IO.Stream, Reader As StreamReader

        'Init
        GetPage = False
        m_bOnHold = True
        Cursor.Current = Cursors.WaitCursor
        'Init Progress Bar
        PBar.Value = 0
        PBar.Maximum = 10
        PBar.Visible = True
        'Get Proxy Info
        objUserSettings = New frmProxySettings
        objUserSettings.GetSettings()
        objUserSettings.SetProxyMode()
        m_oProxySettings = objUserSettings.oProxy
        'Init Get
        Try
            ' The first address listed for the local host is sent as the ip parameter.
            HostInfo = Dns.GetHostEntry(Dns.GetHostName())
            PBar.Value = 1
            Console.WriteLine(HostInfo.AddressList.GetValue(0).ToString)
            ' Fields the form does not collect are sent as "-". Every slash in the whole query,
            ' including slashes inside user values, becomes a dash, and double quotes and
            ' apostrophes are then removed. Values are otherwise appended as typed.
            strResult = Replace("?ip=" & HostInfo.AddressList.GetValue(0).ToString & "&snum=" & txtLC1.Text & txtLC2.Text & txtLC3.Text & txtLC4.Text & "&name=" & txtName.Text & "&co=" & txtOrg.Text & "&zip=" & txtZip.Text & "&phn=" & txtPhone.Text & "&eml=" & txtEmail.Text & "&title=-&add1=-&add2=-&city=-&st=-&ctry=" & txtCountry.Text & "&fax=-&bt=-&cc=-&clg=-&dpt=-&cse=-&grd=-&elst=-&ctyp=-", "/", "-")
            strResult = Replace(strResult, Chr(34), "")
            strResult = Replace(strResult, "'", "")
            GetRequest = WebRequest.Create(url & strResult)
            GetRequest.Proxy = m_oProxySettings
            PBar.Value = 3
            ' strResult is reused here to collect the response body.
            strResult = ""
            Response = GetRequest.GetResponse
            With Response
                Stream = .GetResponseStream()
                encode = System.Text.Encoding.GetEncoding("utf-8")
                Reader = New StreamReader(Stream, encode)
                PBar.Value = 5
                ' Reads the body in chunks of up to 256 characters, appending each one, until Read
                ' returns 0.
                read = Reader.Read(buff, 0, 256)
                Do While read > 0
                    text = New String(buff, 0, read)
                    strResult = strResult & text
                    read = Reader.Read(buff, 0, 256)
                Loop
                PBar.Value = 8
                ' InStr gives the position where the closing title tag starts, and Mid takes the
                ' 15 characters before it; for example, a tag starting at position 40 gives
                ' positions 25 to 39. Any exception in the request or in this parsing leaves
                ' GetPage False and shows the connection-failed message.
                read = InStr(strResult, "</title>")
                strResult = Mid(strResult, read - 15, 15)
                Console.WriteLine(strResult)
                If strResult = "ACTIVATI0N PAGE" Then GetPage = True
            End With
        Catch ex As Exception
            MessageBox.Show(DISPLAYTEXT.Item("Activate-MsgServerConnectFailed"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            ' The response is closed in Finally, so it is released on both the success and the
            ' failure path.
            If Not Response Is Nothing Then Response.Close()
        End Try
        'Cleanup
        PBar.Value = 10 : PBar.Visible = False : m_bOnHold = False
        Cursor.Current = Cursors.Default
    End Function

    ''' <summary>
    ''' Reloads the contact fields and proxy settings from user.xml by matching the top-level
    ''' element names that SaveUserInformation writes; the license element matches a case with no
    ''' action. Any load or parse error is shown as the full exception text, and the remaining
    ''' elements are not read.
    ''' </summary>
    Private Sub CheckUserInformation()
        Dim domDoc As New XmlDocument
        Dim node As XmlElement

        ' With XmlResolver set to Nothing, the document is loaded without resolving external
        ' resources.
        domDoc.XmlResolver = Nothing
        If File.Exists(COMMONAPPDATA & "\user.xml") Then
            Try
                domDoc.Load(COMMONAPPDATA & "\user.xml")
                For Each node In domDoc.DocumentElement.ChildNodes
                    Select Case node.Name
                        Case "license"
                        Case "name"
                            txtName.Text = node.InnerText
                        Case "phone"
                            txtPhone.Text = node.InnerText
                        Case "email"
                            txtEmail.Text = node.InnerText
                        Case "org"
                            txtOrg.Text = node.InnerText
                        Case "zip"
                            txtZip.Text = node.InnerText
                        Case "country"
                            txtCountry.Text = node.InnerText
                        Case "webproxy"
                            ' A missing autodetect attribute reads as an empty string and is taken
                            ' as "True", the same default that SaveUserInformation writes.
                            If node.GetAttribute("autodetect") = "" Then
                                m_ProxyInfo.gAutodetect = "True"
                            Else
                                m_ProxyInfo.gAutodetect = node.GetAttribute("autodetect")
                            End If
                            m_ProxyInfo.gAddress = node.InnerText
                            m_ProxyInfo.gPort = node.GetAttribute("port")
                            m_ProxyInfo.gAuth = node.GetAttribute("auth")
                    End Select
                Next
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        End If
        node = Nothing : domDoc = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds user.xml from scratch on each call: an information root with license, name, phone,
    ''' email, org, zip, country and webproxy children, in the names CheckUserInformation reads
    ''' back. The license is stored with dashes between the four groups.
    ''' </summary>
    Private Sub SaveUserInformation()
        Dim root As XmlElement, node As XmlElement
        Dim domDoc As New XmlDocument
        domDoc.PreserveWhitespace = False
        root = domDoc.CreateElement("information")
        domDoc.AppendChild(root)
        node = domDoc.CreateElement("license")
        node.InnerText = txtLC1.Text & "-" & txtLC2.Text & "-" & txtLC3.Text & "-" & txtLC4.Text
        root.AppendChild(node)

        node = domDoc.CreateElement("name")
        node.InnerText = txtName.Text
        root.AppendChild(node)

        node = domDoc.CreateElement("phone")
        node.InnerText = txtPhone.Text
        root.AppendChild(node)

        node = domDoc.CreateElement("email")
        node.InnerText = txtEmail.Text
        root.AppendChild(node)

        node = domDoc.CreateElement("org")
        node.InnerText = txtOrg.Text
        root.AppendChild(node)

        node = domDoc.CreateElement("zip")
        node.InnerText = txtZip.Text
        root.AppendChild(node)

        node = domDoc.CreateElement("country")
        node.InnerText = txtCountry.Text
        root.AppendChild(node)

        node = domDoc.CreateElement("webproxy")
        If m_ProxyInfo.gAutodetect = "" Then
            node.SetAttribute("autodetect", "True")
        Else
            node.SetAttribute("autodetect", m_ProxyInfo.gAutodetect)
        End If
        node.InnerText = m_ProxyInfo.gAddress
        node.SetAttribute("port", m_ProxyInfo.gPort)
        node.SetAttribute("auth", m_ProxyInfo.gAuth)
        root.AppendChild(node)
        ' The writer overwrites any existing user.xml, with formatting turned off so that no
        ' indentation is added.
        Dim objXMLWriter As XmlTextWriter = New XmlTextWriter(COMMONAPPDATA & "\user.xml", Nothing)
        objXMLWriter.Formatting = Formatting.None
        domDoc.Save(objXMLWriter)
        objXMLWriter.WriteEndDocument()
        objXMLWriter.Close()
        objXMLWriter = Nothing : node = Nothing : root = Nothing
    End Sub

    ''' <summary>
    ''' Collects every problem into one message, each on its own line starting with "- ", instead of
    ''' stopping at the first problem, and returns True only when none is found. The four boxes must
    ''' hold 16 characters in total, and the third character of the first box must be "A"; for
    ''' example, XYAZ passes and XYZA fails.
    ''' </summary>
    Private Function VerifyFields() As Boolean
        Dim Msg As String = ""

        If Len(txtLC1.Text & txtLC2.Text & txtLC3.Text & txtLC4.Text) <> 16 Then
            Msg = Msg & Chr(13) & Chr(10) & "- " & DISPLAYTEXT.Item("Activate-ErrLicCodeLength")
        Else
            If txtLC1.Text.Substring(2, 1) <> "A" Then
                Msg = Msg & Chr(13) & Chr(10) & "- " & DISPLAYTEXT.Item("Activate-ErrLicCodeInvalid")
            End If
        End If
        If txtName.Text = "" Then
            Msg = Msg & Chr(13) & Chr(10) & "- " & DISPLAYTEXT.Item("Activate-ErrNameBlank")
        End If
        If txtPhone.Text = "" Then
            Msg = Msg & Chr(13) & Chr(10) & "- " & DISPLAYTEXT.Item("Activate-ErrPhoneBlank")
        End If
        If txtEmail.Text = "" Then
            Msg = Msg & Chr(13) & Chr(10) & "- " & DISPLAYTEXT.Item("Activate-ErrEmailBlank")
        Else
            ' The email check only requires an "@" and a "." somewhere in the text.
            If InStr(txtEmail.Text, "@") = 0 Or InStr(txtEmail.Text, ".") = 0 Then
                Msg = Msg & Chr(13) & Chr(10) & "- " & DISPLAYTEXT.Item("Activate-ErrEmailInvalid")
            End If
        End If
        If txtOrg.Text = "" Then
            Msg = Msg & Chr(13) & Chr(10) & "- " & DISPLAYTEXT.Item("Activate-ErrOrgBlank")
        End If
        If txtZip.Text = "" Then
            Msg = Msg & Chr(13) & Chr(10) & "- " & DISPLAYTEXT.Item("Activate-ErrZipBlank")
        End If
        If txtCountry.Text = "" Then
            Msg = Msg & Chr(13) & Chr(10) & "- " & DISPLAYTEXT.Item("Activate-ErrCountryBlank")
        End If
        'Results
        If Msg = "" Then
            VerifyFields = True
        Else
            MessageBox.Show(DISPLAYTEXT.Item("Activate-MsgPleaseCorrect") & Msg, DISPLAYTEXT.Item("Activate"))
            VerifyFields = False
        End If
    End Function

    ''' <summary>
    ''' Decides which of the code and dongle options are enabled, and fills, locks or clears the
    ''' four license boxes according to the step 2 choice and the selected device. The boxes are
    ''' unlocked first, so each path starts from editable boxes.
    ''' </summary>
    Private Sub CheckOptions(ByVal DonglePresent As Boolean)
        'Specifics        
        txtLC1.ReadOnly = False : txtLC2.ReadOnly = False : txtLC3.ReadOnly = False : txtLC4.ReadOnly = False
        ' This branch runs unless a dongle is both present and selected.
        If Not DonglePresent Or cboDevice.SelectedItem <> DISPLAYTEXT.Item("Activate-HardwareDongle") Then
            optCode.Enabled = True
            If optDongle.Checked = True And cboDevice.SelectedItem = DISPLAYTEXT.Item("Activate-Computer") Then optCode.Checked = True
            If (optAuthor.Checked Or optEvaluate.Checked Or optDongle.Checked) And cboDevice.SelectedItem <> "ResponseCard " & DISPLAYTEXT.Item("Activate-Receiver") Then
                ' The author, evaluate and dongle choices receive a fixed built-in code when the
                ' receiver is not selected; evaluate and dongle also lock the boxes. In this
                ' single-line If, all four ReadOnly assignments depend on the condition.
                txtLC1.Text = "MUAL" : txtLC2.Text = "MXWF" : txtLC3.Text = "LP0N" : txtLC4.Text = "ABUB"
                If optEvaluate.Checked Or optDongle.Checked Then txtLC1.ReadOnly = True : txtLC2.ReadOnly = True : txtLC3.ReadOnly = True : txtLC4.ReadOnly = True
            ElseIf txtLC1.Text & txtLC2.Text & txtLC3.Text & txtLC4.Text = "MUALMXWFLP0NABUB" Then
                ' Returning to a purchased license clears the built-in code so the user types
                ' their own, while any other code already typed is kept.
                txtLC1.Text = "" : txtLC2.Text = "" : txtLC3.Text = "" : txtLC4.Text = ""
            End If
            ' The dongle option is offered only for a purchased license that is not going to the
            ' receiver; otherwise the code option is forced on.
            If optPurchase.Checked = True And cboDevice.SelectedItem <> "ResponseCard " & DISPLAYTEXT.Item("Activate-Receiver") Then
                optDongle.Enabled = True
            Else
                optCode.Checked = True
                optDongle.Enabled = False
            End If
        Else
            ' When a dongle is present and selected, only the dongle option remains, the boxes are
            ' emptied and the code option is disabled.
            optDongle.Enabled = True : optDongle.Checked = True
            txtLC1.Text = "" : txtLC2.Text = "" : txtLC3.Text = "" : txtLC4.Text = ""
            optCode.Enabled = False
        End If
    End Sub

#End Region

#Region " Control "

    ''' <summary>
    ''' Greys the link, lets it repaint and pauses 200 ms as click feedback, shows the modal dialog,
    ''' then restores the red link colour. lblPrivacy and lblEvaluate follow the same pattern.
    ''' </summary>
    Private Sub lblDongle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDongle.Click
        Me.lblDongle.ForeColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlDark)
        Windows.Forms.Application.DoEvents() : System.Threading.Thread.Sleep(200)
        Dim myDongle As New frmDongle
        myDongle.ShowDialog() : myDongle = Nothing
        Me.lblDongle.ForeColor = System.Drawing.Color.FromKnownColor(KnownColor.IndianRed)
    End Sub

    ''' <summary>
    ''' Focus moves to the next box once four characters are entered; txtLC4 needs no handler
    ''' because it is the last box.
    ''' </summary>
    Private Sub txtLC1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLC1.TextChanged
        If txtLC1.TextLength = 4 Then txtLC2.Focus()
    End Sub
    Private Sub txtLC2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLC2.TextChanged
        If txtLC2.TextLength = 4 Then txtLC3.Focus()
    End Sub
    Private Sub txtLC3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLC3.TextChanged
        If txtLC3.TextLength = 4 Then txtLC4.Focus()
    End Sub

    Private Sub lblPrivacy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPrivacy.Click
        Me.lblPrivacy.ForeColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlDark)
        Windows.Forms.Application.DoEvents() : System.Threading.Thread.Sleep(200)
        Dim myPrivacy As New frmPrivacy
        myPrivacy.ShowDialog() : myPrivacy = Nothing
        Me.lblPrivacy.ForeColor = System.Drawing.Color.FromKnownColor(KnownColor.IndianRed)
    End Sub
    ''' <summary>
    ''' Picking the dongle option fills and locks the built-in code at once, matching what
    ''' CheckOptions does for that choice.
    ''' </summary>
    Private Sub optDongle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDongle.Click
        txtLC1.Text = "MUAL" : txtLC2.Text = "MXWF" : txtLC3.Text = "LP0N" : txtLC4.Text = "ABUB" : txtLC1.ReadOnly = True : txtLC2.ReadOnly = True : txtLC3.ReadOnly = True : txtLC4.ReadOnly = True
    End Sub
    ''' <summary>
    ''' Reapplies the option rules using the dongle state at the moment of the click.
    ''' </summary>
    Private Sub optCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCode.Click
        CheckOptions(m_oHaspKey.CheckHasp())
    End Sub

    ''' <summary>
    ''' Cancels any close request while GetPage is in progress.
    ''' </summary>
    Private Sub frmActivate_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If m_bOnHold Then e.Cancel = True
    End Sub

    Private Sub lblEvaluate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblEvaluate.Click
        Me.lblEvaluate.ForeColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlDark)
        Windows.Forms.Application.DoEvents() : System.Threading.Thread.Sleep(200)
        Dim myEvaluate As New frmEvaluate
        myEvaluate.ShowDialog() : myEvaluate = Nothing
        Me.lblEvaluate.ForeColor = System.Drawing.Color.FromKnownColor(KnownColor.IndianRed)
    End Sub

#End Region

#Region " Activation Generator "

    ''' <summary>
    ''' Adds up one value per character of the code: digits count as their value, uppercase letters
    ''' as their position in the alphabet (A=1 to Z=26), and anything else as 0. It then returns
    ''' Int(sqrt(pi * sum^2 * key)), where the key comes from lblKey. For example, AB12 alone sums
    ''' to 1+2+1+2 = 6, and with key 1000 this gives sqrt(3.14159*36*1000), about 336.3, so 336.
    ''' </summary>
    Private Function GenerateActivationCode() As Integer
        Dim KeyKey As Integer, CharList As String, TmpCode As String, ch As Integer, Summing As Integer
        CharList = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        TmpCode = txtLC1.Text & txtLC2.Text & txtLC3.Text & txtLC4.Text
        For ch = 1 To Len(TmpCode)
            If IsNumeric(Mid(TmpCode, ch, 1)) Then
                Summing = Summing + Val(Mid(TmpCode, ch, 1))
            Else
                Summing = Summing + InStr(CharList, Mid(TmpCode, ch, 1))
            End If
        Next ch
        KeyKey = Val(lblKey.Text)
        GenerateActivationCode = Int(Math.Sqrt(Math.PI * (Summing * Summing) * KeyKey))
    End Function

#End Region

#Region " Style "

    ''' <summary>
    ''' Sets FlatStyle.System on button controls so they use the system visual style, but only when
    ''' the OS major version is above 4 and the minor version is above 0; 5.1 passes this test,
    ''' while 6.0 does not. The BaseType test matches only controls whose direct base class is
    ''' ButtonBase. The proxy box starts ticked when either a saved proxy address or a saved port is
    ''' present.
    ''' </summary>
    Private Sub frmActivate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Environment.OSVersion.Version.Major > 4 And Environment.OSVersion.Version.Minor > 0 Then
            Dim x As Integer
            For x = 0 To Me.Controls.Count - 1
                If Me.Controls(x).GetType().BaseType Is GetType(System.Windows.Forms.ButtonBase) Then
                    Dim ctl As System.Windows.Forms.ButtonBase
                    ctl = Me.Controls(x)
                    ctl.FlatStyle = FlatStyle.System
                End If
                RecursivelyFormatForWinXP(Me.Controls(x))
            Next x
        End If
        If m_ProxyInfo.gAddress = "" AndAlso m_ProxyInfo.gPort = "" Then
            chkProxy.Checked = False
        Else
            chkProxy.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Applies the same FlatStyle change at every nesting level below the given control.
    ''' </summary>
    Private Sub RecursivelyFormatForWinXP(ByVal control As System.Windows.Forms.Control)
        Dim x As Integer
        For x = 0 To control.Controls.Count - 1
            If control.Controls(x).GetType().BaseType Is GetType(System.Windows.Forms.ButtonBase) Then
                Dim ctl As System.Windows.Forms.ButtonBase
                ctl = control.Controls(x)
                ctl.FlatStyle = FlatStyle.System
            End If
            If control.Controls.Count > 0 Then
                RecursivelyFormatForWinXP(control.Controls(x))
            End If
        Next x
    End Sub
    ''' <summary>
    ''' Paints two orange gradient ellipses, then a black rounded rectangle under a white one that
    ''' is 1 pixel smaller. Both rectangles are shifted up and left by (-18,-77), so only their
    ''' lower-right corners and edges show, with a thin black outline. A black and a blue rounded
    ''' band near the bottom follow, the blue one offset 1 pixel to leave a black edge. The Resize
    ''' handler invalidates the form, so all of this is redrawn at the new size.
    ''' </summary>
    Private Sub frmActivate_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim colBlend(0) As Color, rBrush As Brush, rF As RectangleF
        Dim pth As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
        'Draw UR
        pth.AddEllipse(Me.Width - CInt(Me.Height / 2), CInt(Me.Height / 4), Me.Height, CInt(Me.Height * 1.5))
        Dim pthBrush As New System.Drawing.Drawing2D.PathGradientBrush(pth)
        colBlend(0) = Color.FromArgb(251, 230, 148)
        pthBrush.SurroundColors = colBlend
        pthBrush.CenterColor = Color.FromArgb(239, 150, 21)
        e.Graphics.FillPath(pthBrush, pth)
        pth.Dispose()
        pthBrush.Dispose()
        'Draw UL
        pth = New System.Drawing.Drawing2D.GraphicsPath
        pth.AddEllipse(0 - CInt(Me.Height / 8), Me.Height - CInt(Me.Height / 4), CInt(Me.Height / 4), CInt(Me.Height / 4))
        pthBrush = New System.Drawing.Drawing2D.PathGradientBrush(pth)
        colBlend(0) = Color.FromArgb(251, 230, 148)
        pthBrush.SurroundColors = colBlend
        pthBrush.CenterColor = Color.FromArgb(239, 150, 21)
        e.Graphics.FillPath(pthBrush, pth)
        'Draw Rounded Rect
        rF = New RectangleF(-18, -77, Me.Width, Me.Height)
        ' The stock black and white brushes are only borrowed; the Dispose at the end applies to
        ' rBrush's last value, the SolidBrush created for the blue band.
        rBrush = Brushes.Black
        Using rgn As Region = GetRoundedRect(rF, 12)
            e.Graphics.FillRegion(rBrush, rgn)
        End Using
        rF = New RectangleF(-18, -77, Me.Width - 1, Me.Height - 1)
        rBrush = Brushes.White
        Using rgn As Region = GetRoundedRect(rF, 12)
            e.Graphics.FillRegion(rBrush, rgn)
        End Using
        rF = New RectangleF(Me.Width - (Me.Width - 12), Me.Height - 66, Me.Width, Me.Height / 4)
        rBrush = Brushes.Black
        Using rgn As Region = GetRoundedRect(rF, 7)
            e.Graphics.FillRegion(rBrush, rgn)
        End Using
        rF = New RectangleF(Me.Width - (Me.Width - 12) + 1, Me.Height - 66 + 1, Me.Width, Me.Height / 4)
        rBrush = New System.Drawing.SolidBrush(Color.FromArgb(51, 153, 255))
        Using rgn As Region = GetRoundedRect(rF, 7)
            e.Graphics.FillRegion(rBrush, rgn)
        End Using

        pth.Dispose() : pthBrush.Dispose() : rBrush.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a black rounded outline from four quarter arcs of the given diameter, starting
    ''' top-left and going clockwise, joined by straight edges offset by half the diameter from each
    ''' corner.
    ''' </summary>
    Public Sub DrawRoundedRectangle(ByVal objGraphics As Graphics, ByVal m_intxAxis As Integer, ByVal m_intyAxis As Integer, ByVal m_intWidth As Integer, ByVal m_intHeight As Integer, ByVal m_diameter As Integer)
        Dim r As New RectangleF(m_intxAxis, m_intyAxis, m_intWidth, m_intHeight)
        Dim rect As New RectangleF(r.Location, New SizeF(m_diameter, m_diameter))
        objGraphics.DrawArc(System.Drawing.Pens.Black, rect, 180, 90)
        ' get top line
        objGraphics.DrawLine(System.Drawing.Pens.Black, (m_intxAxis + CInt(m_diameter / 2)), m_intyAxis, (m_intxAxis + m_intWidth - CInt(m_diameter / 2)), m_intyAxis)
        ' draw arc and right line
        rect.X = r.Right - m_diameter
        objGraphics.DrawArc(System.Drawing.Pens.Black, rect, 270, 90)
        objGraphics.DrawLine(System.Drawing.Pens.Black, (m_intxAxis + m_intWidth), (m_intyAxis + CInt(m_diameter / 2)), (m_intxAxis + m_intWidth), (m_intyAxis + m_intHeight - CInt(m_diameter / 2)))
        ' do same for the bottom part
        rect.Y = r.Bottom - m_diameter
        objGraphics.DrawArc(System.Drawing.Pens.Black, rect, 0, 90)
        objGraphics.DrawLine(System.Drawing.Pens.Black, (m_intxAxis + CInt(m_diameter / 2)), (m_intyAxis + m_intHeight), (m_intxAxis + m_intWidth - CInt(m_diameter / 2)), (m_intyAxis + m_intHeight))
        ' and left part
        rect.X = r.Left
        objGraphics.DrawArc(System.Drawing.Pens.Black, rect, 90, 90)
        objGraphics.DrawLine(System.Drawing.Pens.Black, m_intxAxis, (m_intyAxis + CInt(m_diameter / 2)), m_intxAxis, (m_intyAxis + m_intHeight - CInt(m_diameter / 2)))
    End Sub
    ''' <summary>
    ''' Builds a region from four corner arcs of the given radius, going clockwise from top-left. A
    ''' radius of 0 or less gives the plain rectangle. A radius of at least half the shorter side
    ''' goes to GetCapsule, because the corner arcs would otherwise overlap; for example, a 100x20
    ''' rectangle with radius 12 has 12 &gt;= 10, so it becomes a capsule.
    ''' </summary>
    Private Function GetRoundedRect(ByVal BaseRect As RectangleF, ByVal Radius As Single) As Region
        If Radius <= 0.0F Then
            Return New Region(BaseRect)
        ElseIf Radius >= (Math.Min(BaseRect.Width, BaseRect.Height)) / 2.0 Then
            Return GetCapsule(BaseRect)
        End If

        Dim Diameter As Single = Radius + Radius
        Dim ArcRect As New RectangleF(BaseRect.Location, New SizeF(Diameter, Diameter))
        Dim Path As New System.Drawing.Drawing2D.GraphicsPath()
        With Path
            .AddArc(ArcRect, 180, 90)
            ArcRect.X = BaseRect.Right - Diameter
            .AddArc(ArcRect, 270, 90)
            ArcRect.Y = BaseRect.Bottom - Diameter
            .AddArc(ArcRect, 0, 90)
            ArcRect.X = BaseRect.Left
            .AddArc(ArcRect, 90, 90)
            .CloseFigure()
        End With
        Dim rgn As New Region(Path)
        Path.Dispose()
        Return rgn
    End Function
    ''' <summary>
    ''' Builds a capsule from two half circles whose diameter is the shorter side, placed at the two
    ''' ends along the longer side and joined when the figure is closed. A square becomes an
    ''' ellipse, and any exception also falls back to the ellipse. The figure is closed in Finally
    ''' on every path.
    ''' </summary>
    Private Function GetCapsule(ByVal BaseRect As RectangleF) As Region
        Dim Diameter As Single
        Dim ArcRect As SizeF
        Dim Arc1Rect As RectangleF
        Dim Path As New System.Drawing.Drawing2D.GraphicsPath()
        With Path
            Try
                If BaseRect.Width > BaseRect.Height Then
                    Diameter = BaseRect.Height
                    ArcRect = New SizeF(Diameter, Diameter)
                    Arc1Rect = New RectangleF(BaseRect.Location, ArcRect)
                    .AddArc(Arc1Rect, 90, 180)
                    Arc1Rect.X = BaseRect.Right - Diameter
                    .AddArc(Arc1Rect, 270, 180)
                ElseIf BaseRect.Height > BaseRect.Width Then
                    Diameter = BaseRect.Width
                    ArcRect = New SizeF(Diameter, Diameter)
                    Arc1Rect = New RectangleF(BaseRect.Location, ArcRect)
                    .AddArc(Arc1Rect, 180, 180)
                    Arc1Rect.Y = BaseRect.Bottom - Diameter
                    .AddArc(Arc1Rect, 0, 180)
                Else
                    .AddEllipse(BaseRect)
                End If
            Catch ex As Exception
                .AddEllipse(BaseRect)
            Finally
                .CloseFigure()
            End Try
        End With
        Dim rgn As New Region(Path)
        Path.Dispose()
        Return rgn
    End Function
    ''' <summary>
    ''' The Paint geometry is computed from the form size, so a resize forces a full repaint.
    ''' </summary>
    Private Sub frmActivate_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Invalidate()
    End Sub

#End Region

#Region " Buttons "

    ''' <summary>
    ''' The Finish caption set by ChangeStep selects ActivateLicense, online when optOnline is
    ''' checked and by phone otherwise; any other caption moves the wizard one step forward.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If m_bOnHold Then Exit Sub
        If btnNext.Text <> DISPLAYTEXT.Item("Finish") Then ChangeStep(True) Else ActivateLicense(optOnline.Checked)
    End Sub
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        If m_bOnHold Then Exit Sub
        ChangeStep(False)
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If m_bOnHold Then Exit Sub
        ' Cancel hides the form rather than closing it.
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Unticking resets the proxy info to autodetect with no address, port or authentication, and
    ''' applies that mode through a new frmProxySettings; ticking only shows the settings button.
    ''' </summary>
    Private Sub chkProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProxy.CheckedChanged
        If chkProxy.Checked = True Then
            btnProxy.Visible = True
        Else
            btnProxy.Visible = False
            m_ProxyInfo.gAutodetect = "True"
            m_ProxyInfo.gAuth = ""
            m_ProxyInfo.gAddress = ""
            m_ProxyInfo.gPort = ""
            Dim xMode As New frmProxySettings
            xMode.SetProxyMode()
        End If
    End Sub
    ''' <summary>
    ''' The proxy option only matters for online activation; leaving online unticks it, which
    ''' triggers the proxy reset in chkProxy_CheckedChanged.
    ''' </summary>
    Private Sub optOnline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOnline.CheckedChanged
        If optOnline.Checked = True Then
            chkProxy.Enabled = True
        Else
            chkProxy.Enabled = False : chkProxy.Checked = False : btnProxy.Visible = False
        End If
    End Sub
    Private Sub btnProxy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProxy.Click
        Dim frmSettings As New frmProxySettings
        frmSettings.ShowDialog()
    End Sub

#End Region

    Private Sub pnlStep4_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlStep4.Paint

    End Sub

    Private Sub optPhone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPhone.CheckedChanged

    End Sub
End Class
