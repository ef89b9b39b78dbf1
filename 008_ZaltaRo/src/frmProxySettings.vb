Imports System.Xml
Imports System.IO

Public Class frmProxySettings

    ''' <summary>
    ''' Proxy used by TestPage. SetProxyMode fills in its address and credentials in manual mode and
    ''' replaces it with a new instance in auto mode. It is public, so callers can read it after the
    ''' form closes.
    ''' </summary>
    Public oProxy As New Net.WebProxy

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Runs after InitializeComponent because the controls must exist before their captions can
        ' be set from the language table.
        SetFormText()
    End Sub

    Private Sub SetFormText()
        btnDone.Text = Language.DISPLAYTEXT("Done")
        btnTest.Text = Language.DISPLAYTEXT("Proxy-Test")
        grpAuth.Text = Language.DISPLAYTEXT("Proxy-Auth")
        Label3.Text = Language.DISPLAYTEXT("Proxy-Domain")
        Label2.Text = Language.DISPLAYTEXT("Proxy-Pwd")
        Label1.Text = Language.DISPLAYTEXT("Proxy-User")
        radManual.Text = Language.DISPLAYTEXT("Proxy-Manual")
        radAuto.Text = Language.DISPLAYTEXT("Proxy-Auto")
        grpSettings.Text = Language.DISPLAYTEXT("Proxy-ProxySettings")
        chkAuth.Text = Language.DISPLAYTEXT("Proxy-ReqAuth")
        lblPort.Text = Language.DISPLAYTEXT("Proxy-Port")
        lblAddress.Text = Language.DISPLAYTEXT("Proxy-Address")
        Me.Text = Language.DISPLAYTEXT("Proxy-ProxySettings")
    End Sub

#Region "Settings"

    ''' <summary>
    ''' Fills the form from one of two sources. When m_ProxyInfo has both an empty address and an
    ''' empty port, it reads the webproxy element of settings.xml and also copies those values into
    ''' m_ProxyInfo. Otherwise it shows the values already held in m_ProxyInfo.
    ''' </summary>
    Public Sub GetSettings()
        Dim xmldoc As New XmlDocument
        Dim webproxy As XmlElement

        If m_ProxyInfo.gAddress = "" AndAlso m_ProxyInfo.gPort = "" Then
            If File.Exists(COMMONAPPDATA & "\settings.xml") Then
                Try
                    xmldoc.Load(COMMONAPPDATA & "\settings.xml")
                    webproxy = xmldoc.DocumentElement.Item("webproxy")

                    If Not webproxy Is Nothing Then
                        ' Only the exact string "True" selects auto mode; a missing attribute or
                        ' any other value falls to manual mode.
                        If webproxy.GetAttribute("autodetect") = "True" Then
                            radAuto.Checked = True
                            radManual.Checked = False
                            m_ProxyInfo.gAutodetect = "True"
                            ' Calls the handler directly so the groups are disabled and oProxy is
                            ' rebuilt even if setting Checked raised no event, as happens when
                            ' radAuto was already checked.
                            radAuto_CheckedChanged(radAuto, Nothing)
                        Else
                            radAuto.Checked = False
                            radManual.Checked = True
                            m_ProxyInfo.gAutodetect = "False"
                            ' The proxy address is stored as the element's inner text, and the
                            ' port as a separate attribute.
                            txtAddress.Text = webproxy.InnerText
                            m_ProxyInfo.gAddress = webproxy.InnerText
                            txtPort.Text = webproxy.GetAttribute("port")
                            m_ProxyInfo.gPort = webproxy.GetAttribute("port")

                            If Not webproxy.GetAttribute("auth") = "" Then
                                m_ProxyInfo.gAuth = webproxy.GetAttribute("auth")

                                ' The auth attribute holds the encrypted string that btnDone_Click
                                ' builds as user||password||domain.
                                Dim decryptedstr As String = DES.Decrypt(webproxy.GetAttribute("auth"))

                                chkAuth.Checked = True

                                ' For example, a decrypted "bob||pw||CORP" splits into
                                ' {"bob","pw","CORP"}, which fill the user, password and domain
                                ' boxes in that order.
                                Dim arr() As String = Split(decryptedstr, "||")
                                txtuser.Text = arr(0)
                                txtpass.Text = arr(1)
                                txtdomain.Text = arr(2)
                            Else
                                chkAuth.Checked = False
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' Load errors are only written to the console, and the form keeps whatever
                    ' control state was set before the failure.
                    Console.WriteLine(ex.ToString)
                End Try
            End If
        Else
            ' Mirrors the file branch but reads the values btnDone_Click stored in m_ProxyInfo;
            ' this branch does not change m_ProxyInfo.
            If m_ProxyInfo.gAutodetect = "True" Then
                radAuto.Checked = True
                radManual.Checked = False
                radAuto_CheckedChanged(radAuto, Nothing)
            Else
                radAuto.Checked = False
                radManual.Checked = True
                txtAddress.Text = m_ProxyInfo.gAddress
                txtPort.Text = m_ProxyInfo.gPort
                If Not m_ProxyInfo.gAuth = "" Then
                    Dim decryptedstr As String = DES.Decrypt(m_ProxyInfo.gAuth)

                    chkAuth.Checked = True

                    Dim arr() As String = Split(decryptedstr, "||")
                    txtuser.Text = arr(0)
                    txtpass.Text = arr(1)
                    txtdomain.Text = arr(2)
                End If
            End If

        End If
        xmldoc = Nothing
        webproxy = Nothing
    End Sub


#End Region

    ''' <summary>
    ''' Sends one request through oProxy and returns True when a response with a non-null stream
    ''' arrives. Any exception, such as a timeout, a name lookup failure or a proxy refusal, returns
    ''' False.
    ''' </summary>
    Private Function TestPage(ByVal sAddress As String, Optional ByVal ms As Integer = 500) As Boolean
        Dim response As Net.WebResponse
        Dim request As Net.WebRequest


        '// Create a new HttpWebRequest object.
        Try
            request = Net.WebRequest.Create(sAddress)
            ' The timeout is in milliseconds, so the default of 500 allows half a second.
            request.Timeout = ms
            request.Proxy = oProxy
            response = request.GetResponse
            If Not response.GetResponseStream() Is Nothing Then
                response.Close()
                Return True
            Else
                response.Close()
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Applies the form's current values to oProxy first, so the test uses exactly what is on
    ''' screen.
    ''' </summary>
    Private Sub btnTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTest.Click
        If SetProxyMode() = False Then
            MessageBox.Show(Language.DISPLAYTEXT("Proxy-MsgTestFailed"))
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        Dim bSuccess As Boolean = False

        ' Makes up to 15 attempts with a 2000 ms timeout each: i = 1 to 5 tries the first host, 6
        ' to 10 the second and 11 to 15 the third. It stops at the first success.
        For i As Integer = 1 To 15
            If i < 6 Then
                If TestPage("http://www.vendor.example", 2000) = True Then bSuccess = True
            End If

            If i > 5 And i < 11 Then
                If TestPage("http://www.google.com", 2000) = True Then bSuccess = True
            End If

            If i > 10 Then
                If TestPage("http://www.msn.com", 2000) = True Then bSuccess = True
            End If

            If bSuccess = True Then
                Me.Cursor = Cursors.Default
                MessageBox.Show(Language.DISPLAYTEXT("Proxy-MsgTestSuccess"))
                Exit Sub
            End If
        Next
        Me.Cursor = Cursors.Default
        MessageBox.Show(Language.DISPLAYTEXT("Proxy-MsgTestFailed"))
    End Sub

    Public Function SetProxyMode() As Boolean
        Dim uri As Uri

        If radManual.Checked = True Then
            Try
                uri = New Uri(txtAddress.Text & ":" & txtPort.Text)
                oProxy.Address = uri

                '// Use credentials
                If chkAuth.Checked = True Then
                    oProxy.Credentials = New Net.NetworkCredential(txtuser.Text, txtpass.Text, txtdomain.Text)
                Else
                    oProxy.Credentials = Nothing
                End If
            Catch ex As Exception
                Return False
            End Try
        Else
            'reset oProxy
            oProxy = New Net.WebProxy

            ' Clears the boxes so that, in auto mode, only the proxy found below is shown.
            txtAddress.Text = ""
            txtPort.Text = ""
            txtuser.Text = ""
            txtpass.Text = ""
            txtdomain.Text = ""

            '//set Proxy to Default
            If Net.WebRequest.DefaultWebProxy.GetProxy(New Uri("http://www.vendor.example/")).AbsoluteUri <> "http://www.vendor.example/" Then
                oProxy.Address = Net.WebRequest.DefaultWebProxy.GetProxy(New Uri("http://www.vendor.example"))
            End If

            '//display proxy address in text address
            If Not oProxy.Address Is Nothing Then
                Dim s As String = oProxy.Address.ToString
                Dim sArray(2) As String
                If s.LastIndexOf(":") > -1 Then
                    If s.Substring(s.LastIndexOf(":"), 2) = ":/" Then '//not there is a port it's just the first :
                        txtAddress.Text = s
                    Else
                        sArray(0) = s.Substring(0, s.LastIndexOf(":"))
                        sArray(1) = s.Substring(s.LastIndexOf(":") + 1, s.Length - 1 - s.LastIndexOf(":")).Replace("/", "")
                        txtAddress.Text = sArray(0)
                        txtPort.Text = sArray(1)
                    End If
                End If
            End If

        End If

        Return True
    End Function

    ''' <summary>
    ''' Auto mode disables both groups and resolves the proxy from the system. Manual mode
    ''' re-enables the settings group, and re-enables the credentials group only when chkAuth is
    ''' checked.
    ''' </summary>
    Private Sub radAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAuto.CheckedChanged
        If radAuto.Checked = True Then
            grpSettings.Enabled = False
            grpAuth.Enabled = False
            SetProxyMode()
        Else
            grpSettings.Enabled = True
            If chkAuth.Checked = True Then
                grpAuth.Enabled = True
            End If
        End If
    End Sub

    Private Sub chkAuth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAuth.CheckedChanged
        If chkAuth.Checked = True Then
            grpAuth.Enabled = True
        Else
            grpAuth.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only manual mode is validated here, because in auto mode radAuto_CheckedChanged has already
    ''' called SetProxyMode. Results go to m_ProxyInfo only; nothing is written to settings.xml in
    ''' this method.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.Click
        If radManual.Checked = True Then
            If SetProxyMode() = False Then
                MessageBox.Show(Language.DISPLAYTEXT("Proxy-MsgTestFailed"))
                Exit Sub
            End If
        End If

        If radAuto.Checked = True Then
            m_ProxyInfo.gAutodetect = "True"
        Else
            m_ProxyInfo.gAutodetect = "False"
        End If

        m_ProxyInfo.gAddress = Me.txtAddress.Text
        m_ProxyInfo.gPort = Me.txtPort.Text

        If chkAuth.Checked = True Then
            ' If the box is checked but all three fields are blank, no credentials are stored.
            If txtuser.Text = "" AndAlso txtpass.Text = "" AndAlso txtdomain.Text = "" Then
                m_ProxyInfo.gAuth = ""
            Else
                ' This is the same user||password||domain format that GetSettings splits apart.
                m_ProxyInfo.gAuth = DES.Encrypt(txtuser.Text & "||" & txtpass.Text & "||" & txtdomain.Text)
            End If
        Else
            m_ProxyInfo.gAuth = ""
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' A mouse-down on either radio button selects manual mode. If radAuto was checked, unchecking
    ''' it raises radAuto_CheckedChanged, which re-enables the input groups.
    ''' </summary>
    Private Sub _MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radManual.MouseDown, radAuto.MouseDown
        radManual.Checked = True
        radAuto.Checked = False
    End Sub


    ''' <summary>
    ''' Loading the form restores the saved or in-memory settings into the controls.
    ''' </summary>
    Private Sub frmProxySettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetSettings()
    End Sub

    ''' <summary>
    ''' Rejects typed characters other than digits and control keys such as Backspace.
    ''' </summary>
    Private Sub txtPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPort.KeyPress
        If Char.IsControl(e.KeyChar) = False And Char.IsDigit(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub
End Class
