Imports System.Threading
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
''' <summary>
''' Checks a user name and password against a Blackboard server by driving a WebBrowser through
''' logout, login and a check for a logged-in page. The outcome is left in IsValid when the form
''' closes.
''' </summary>
Public Class frmValidUser
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Installed as the process-wide certificate callback; it accepts a server certificate only
    ''' when the SSL policy reports no errors.
    ''' </summary>
    Public Function ValidateAll(ByVal sender As Object, ByVal certificate As X509Certificate, _
            ByVal chain As X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Set when the login page text contains "cosign-shibboleth". On success it makes ExitForm call
    ''' oWiz.SetShibboleth, so oWiz must be assigned before such a login can finish.
    ''' </summary>
    Public bShibboleth As Boolean = False
    Public IsValid As Boolean = False
    Dim sUser As String, sPass As String, sURL As String
    Dim bFirst As Boolean = True
    Dim sKeyPattern As String = ""
    ''' <summary>
    ''' Tracks progress through the login: 0 until the logout page loads, 3 after navigating to the
    ''' login page, 5 while the trigger timer fills in the form, and 6 once the credentials are
    ''' submitted.
    ''' </summary>
    Dim iStep As Integer = 0
    Friend oWiz As BBBBWiz
    Private mySP As ServicePoint
    Public Sub New(ByVal Username As String, ByVal Password As String, ByVal URL As String)
        Me.InitializeComponent()
        sUser = Username
        sPass = Password
        sURL = URL
        Me.wbTest.ScriptErrorsSuppressed = False
        Me.tmrEnd.Interval = 20000
        Me.tmrEnd.Enabled = False
        Me.wbTest.InitializeLifetimeService()
        ' Clears the certificate object cached from any earlier connection to this server.
        mySP = ServicePointManager.FindServicePoint(New Uri(URL))
        If Not mySP.Certificate Is Nothing Then
            mySP.Certificate.Reset()
        End If

        ' This setting is shared by every request in the process that goes through
        ' ServicePointManager, not just by this form.
        ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateAll
        ' Starts at logout so any existing session ends before the login attempt;
        ' wbTest_DocumentCompleted drives every later step.
        Me.wbTest.Url = New Uri(URL + "/webapps/login?action=logout")
    End Sub
    Private Sub tmrTrigger_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTrigger.Tick
        Me.Focus()
        Me.wbTest.Focus()
        ' SendKeys goes to whichever control has focus, so keys are sent only when the browser
        ' actually got focus. Otherwise the tick does nothing and the timer still stops.
        If Me.wbTest.Focused = True Then
            Select Case sKeyPattern
                Case "Login"
                    ' Pumps messages while waiting so the page can finish loading on this UI
                    ' thread.
                    While wbTest.ReadyState <> WebBrowserReadyState.Complete
                        Application.DoEvents()
                        Thread.Sleep(50)
                    End While
                    If Me.wbTest.DocumentText.Contains("cosign-shibboleth") Then
                        bShibboleth = True
                    End If
                    ' Without a password field nothing is submitted and iStep stays 5, so the
                    ' attempt ends only when tmrEnd fires.
                    If Not Me.wbTest.Document.GetElementById("password") Is Nothing Then
                        If Not Me.wbTest.Document.GetElementById("user_id") Is Nothing Then
                            Me.wbTest.Document.GetElementById("user_id").SetAttribute("value", sUser)
                        End If
                        ' A page may name its user-name box "login" rather than "user_id", so both
                        ' are filled when present.
                        If Not Me.wbTest.Document.GetElementById("login") Is Nothing Then
                            Me.wbTest.Document.GetElementById("login").SetAttribute("value", sUser)
                        End If
                        Me.wbTest.Document.GetElementById("password").SetAttribute("value", sPass)
                        Me.wbTest.Document.GetElementById("password").Focus()
                        SendKeys.Send("{ENTER}")
                        iStep = 6
                    End If
                Case "HTTPS"
                    SendKeys.Send("{TAB}" & "{TAB}" & "{ENTER}")
                Case "Certificate"
                    Me.wbTest.Document.Body.All.GetElementsByName("overridelink").Item(0).Focus()
                    SendKeys.Send("{ENTER}")
            End Select
        End If
        ' Each trigger acts once; DocumentCompleted re-enables the timer whenever a later step
        ' needs keys sent.
        Me.tmrTrigger.Enabled = False
    End Sub
    Private Sub wbTest_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wbTest.DocumentCompleted
        ' Pages that load after success, such as the final logout, are ignored.
        If Me.IsValid Then
            Exit Sub
        End If
        ' From the first loaded page on, the attempt fails after 20 seconds unless ExitForm runs
        ' first.
        Me.tmrEnd.Enabled = True
        If Me.iStep < 1 Then
            If Me.wbTest.Url.AbsoluteUri.StartsWith("https://") AndAlso sURL.StartsWith("http://") Then
                sURL = Replace(sURL, "http://", "https://")
                Me.wbTest.Navigate(sURL & "/webapps/login?action=logout")
                Exit Sub
            End If
            ' The trigger's HTTPS case sends Tab, Tab, Enter to pass this page. iStep is
            ' unchanged, so these checks run again on the next page.
            If Me.wbTest.Document.Title = "HTTPS Error: Content Blocked" Then
                sKeyPattern = "HTTPS"
                Me.tmrTrigger.Enabled = True
                Exit Sub
            End If
            ' A blocked certificate ends the check at once as invalid.
            If Me.wbTest.Document.Title = "Certificate Error: Navigation Blocked" Then
                sKeyPattern = "Certificate"
                Me.IsValid = False
                Me.ExitForm()
                Exit Sub
            End If
        End If
        If iStep < 3 Then
            Me.wbTest.Navigate(sURL & "/webapps/login?action=login")
            iStep = 3
            Exit Sub
        End If
        If iStep < 4 Then
            Me.wbTest.ScriptErrorsSuppressed = True
            sKeyPattern = "Login"
            Me.tmrTrigger.Interval = 1000
            Me.tmrTrigger.Enabled = True
            iStep = 5
            Exit Sub
        End If
        ' Page loads are ignored while the timer is filling in the form.
        If iStep = 5 Then
            Exit Sub
        End If
        Dim i As Integer
        ' Success is detected as a logout link in any frame of the loaded page; a page without one
        ' leaves the form waiting for the timeout.
        For i = 0 To Me.wbTest.Document.Window.Frames.Count - 1
            Dim tmpFrame As HtmlWindow = Me.wbTest.Document.Window.Frames.Item(i)
            If Not tmpFrame Is Nothing Then
                If tmpFrame.Document.Body.InnerHtml.Contains("/webapps/login?action=logout") Then
                    Me.IsValid = True
                    ' Logs the test session out again before closing.
                    Me.wbTest.Navigate(sURL & "/webapps/login?action=logout")
                    Me.ExitForm()
                    Exit Sub
                End If
            End If
        Next

    End Sub
    Private Sub ExitForm()
        ' Both timers stop first, so neither can tick against a closing form.
        Me.tmrEnd.Enabled = False
        Me.tmrTrigger.Enabled = False
        Me.Visible = False
        If Me.IsValid And Me.bShibboleth Then
            Me.oWiz.SetShibboleth(Me.sUser)
        End If
        Me.Close()
    End Sub

    Private Sub tmrEnd_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrEnd.Tick
        Me.IsValid = False
        Me.ExitForm()
    End Sub
End Class
