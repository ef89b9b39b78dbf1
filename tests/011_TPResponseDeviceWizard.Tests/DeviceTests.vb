Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports ResponsiveInnovations
Imports TPResponseDeviceWizard

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The response-device wizard as a presenting program drives it: the USB receiver of the device
''' stand-in (serial 0A1B2C3D, channel 001) and vPads over TCP (vPadClientAPI as the pad) on a free
''' port written to responsedevices.xml.
''' </summary>
Public Class DeviceTests
    Implements IClassFixture(Of HostFixture), IDisposable

    Private Shared ReadOnly SettingsFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "AlvaTra", "DraleZa", "responsedevices.xml")
    Private Const USB As String = "USB[0A1B2C3D]"
    Private ReadOnly m_sServer As String
    Private ReadOnly m_lEvents As New List(Of String)
    Private m_iPort As Integer
    Private m_oDevice As RIDevice
    Private m_oWizard As TPRespDeviceWiz

    Public Sub New(ByVal oHost As HostFixture)
        m_sServer = oHost.Server
    End Sub

    ' The vPad hosts share one accept signal: one listens at a time.
    Public Sub Dispose() Implements IDisposable.Dispose
        If m_oWizard IsNot Nothing Then OnUi(Sub() Setup().ClearObjects())
    End Sub

    ''' <summary>A vPad: the code's own client, which keeps what the host sends it.</summary>
    Private Class Pad
        Public ReadOnly Client As New vPadClientAPI()
        Private ReadOnly m_oIn As New Text.StringBuilder
        Public Sub New(ByVal iPort As Integer)
            AddHandler Client.OnDataIn, Sub(e)
                                            SyncLock m_oIn
                                                m_oIn.Append(e.text)
                                            End SyncLock
                                        End Sub
            Client.Connect("127.0.0.1", iPort)
        End Sub
        Public Function Received() As String
            SyncLock m_oIn
                Return m_oIn.ToString()
            End SyncLock
        End Function
    End Class

    Private Function Location(ByVal sType As String, ByVal iStart As Integer, ByVal iEnd As Integer, ByVal sLocation As String, Optional ByVal iChannel As Integer = 0) As String
        Return String.Format("<location type=""{0}"" start=""{1}"" end=""{2}"" use=""True"" id="""" description="""" channel=""{4}"">{3}</location>", sType, iStart, iEnd, sLocation, iChannel)
    End Function

    ''' <summary>Writes responsedevices.xml with a free vPad port and the locations given.</summary>
    Private Sub WriteSettings(ByVal sElements As String, Optional ByVal sLocations As String = "")
        Dim oSocket As New TcpListener(IPAddress.Loopback, 0)
        oSocket.Start()
        m_iPort = CType(oSocket.LocalEndpoint, IPEndPoint).Port
        oSocket.Stop()
        Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile))
        File.WriteAllText(SettingsFile, "<settings><localport>" & m_iPort & "</localport><grouplocations>False</grouplocations>" & sElements & "<locations>" & sLocations.Replace("PORT", m_iPort.ToString()) & "</locations></settings>")
    End Sub

    ''' <summary>Settings with the USB receiver (programmable IDs 1-3, channel 7) and a vPad port (4-5).</summary>
    Private Sub NewPollingWizard(Optional ByVal bConnected As Boolean = False)
        WriteSettings("", Location("ResponseCard Programmable ID", 1, 3, USB, 7) & Location("Turning vPad", 4, 5, "PORT"))
        NewWizard(bConnected)
    End Sub

    Private Sub NewWizard(Optional ByVal bConnected As Boolean = False)
        OnUi(Sub()
                 m_oDevice = New RIDevice()
                 Dim oManager As LicenseManager.LMWebService = Nothing
                 If bConnected Then
                     oManager = New LicenseManager.LMWebService()
                     Assert.True(oManager.ConnectionSettings("teacher", "secret", m_sServer & "/tplicman.asmx"))
                 End If
                 m_oWizard = New TPRespDeviceWiz(m_oDevice, oManager, bConnected, "MATH1", True, "")
                 AddHandler m_oWizard.NewResponse, Sub(l, n, r, id) m_lEvents.Add("response " & l & " " & n & " " & r & " " & id)
                 AddHandler m_oWizard.NewQuestionComment, Sub(l, n, m, id) m_lEvents.Add("question " & n & " " & m)
                 AddHandler m_oWizard.NewFlag, Sub(l, n, r) m_lEvents.Add("flag " & n & " " & r)
                 AddHandler m_oWizard.NewPresComment, Sub(m) m_lEvents.Add("presenter " & m)
             End Sub)
    End Sub

    Private Function Setup() As frmSetup
        Return CType(GetType(TPRespDeviceWiz).GetField("_m_oFrmKP", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_oWizard), frmSetup)
    End Function

    Private Function CurrentStep(ByVal f As frmSetup) As Integer
        Return CInt(GetType(frmSetup).GetField("m_iCurStep", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f))
    End Function

    ''' <summary>Pumps the wizard's thread (its vPad queue runs on a timer) until the condition holds.</summary>
    Private Sub WaitFor(ByVal bDone As Func(Of Boolean))
        For i As Integer = 1 To 100
            OnUi(Sub() Pump(100))
            If bDone() Then Return
        Next
        Throw New TimeoutException()
    End Sub

    Private Function ConnectPad(ByVal sID As String) As Pad
        Dim oPad As New Pad(m_iPort)
        WaitFor(Function() oPad.Received().Contains("vp2SETMODE"))
        oPad.Client.Send("vp2RQID_|" & sID & "_]")
        WaitFor(Function() oPad.Received().Contains("vp2ARQPI"))
        oPad.Client.Send("vp2PI_|x_|First_|Last_|" & sID & "_]")
        Return oPad
    End Function

    Private Sub Press(ByVal sKeypad As String, ByVal sKey As String)
        OnUi(Sub() m_oDevice.Press(0, sKeypad, sKey))
    End Sub

    <Fact>
    Public Sub Create_WithoutLicence_KeepsFiveKeypadsARange()
        WriteSettings("", Location("ResponseCard Programmable ID", 1, 30, USB) & Location("Turning vPad", 31, 40, "PORT"))
        NewWizard()
        Dim tSummary() As TPRespDeviceWiz.ConfigSummary = m_oWizard.ConfigurationSummary
        Assert.Equal(5, m_oWizard.License)
        Assert.Equal({"1-5", "0-0"}, tSummary.Select(Function(t) t.StartNum & "-" & t.EndNum))
    End Sub

    <Fact>
    Public Sub SetupWizard_FindsTheReceiverAndAVPad_NumbersThemWithinCapacity_AndFinishWritesTheSettings()
        If File.Exists(SettingsFile) Then File.Delete(SettingsFile)
        WriteSettings("<vpad>True</vpad><responsecard>True</responsecard><checkserial>False</checkserial>")
        NewWizard()
        Dim f As frmSetup = Setup()
        Dim lMessages As New List(Of String)
        Dim oPad As Pad = Nothing
        Dim bTest As Boolean
        ' Each step runs once its condition holds; message boxes are answered in turn.
        Dim lSteps As New Queue(Of Tuple(Of Func(Of Boolean), Action))
        Dim lAnswers As New Queue(Of String)
        Dim Add As Action(Of Func(Of Boolean), Action) = Sub(c, a) lSteps.Enqueue(Tuple.Create(c, a))
        Dim bBusy As Boolean
        ' Cancel asks; No keeps the wizard open, Yes closes it as cancelled.
        Add(Function() f.Visible, Sub() f.btnCancel.PerformClick())
        Add(Function() True, Sub() f.btnCancel.PerformClick())
        lAnswers.Enqueue("No") : lAnswers.Enqueue("Yes")
        Dim oTimer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    For Each m As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If m.GetType().Name.Contains("MessageBox") AndAlso m.Visible Then
                                            lMessages.Add(MessageText(m))
                                            Dim sAnswer As String = If(lAnswers.Count > 0, lAnswers.Dequeue(), "OK")
                                            AllControls(m).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = sAnswer).PerformClick()
                                        End If
                                    Next
                                    If f.pnlvPad.Visible AndAlso oPad Is Nothing Then
                                        oPad = New Pad(m_iPort)
                                        ThreadPool.QueueUserWorkItem(Sub()
                                                                         SpinWait.SpinUntil(Function() oPad.Received().Contains("vp2SETMODE"), 10000)
                                                                         oPad.Client.Send("vp2DATA_|ABC_|1_|1_]")
                                                                     End Sub)
                                    End If
                                    If bBusy OrElse lSteps.Count = 0 OrElse Not lSteps.Peek().Item1.Invoke() Then Return
                                    bBusy = True
                                    Dim oStep As Action = lSteps.Dequeue().Item2
                                    f.BeginInvoke(New Action(Sub()
                                                                 oStep()
                                                                 bBusy = False
                                                             End Sub))
                                End Sub
        OnUi(Sub()
                 oTimer.Start()
                 m_oWizard.ShowSetup()
             End Sub)
        Assert.True(m_oWizard.Cancelled)
        Assert.Equal(2, lMessages.Count)

        ' Brands from the settings, no serial search: on to identification. The receiver is found by
        ' enumeration, the vPad by a keypress over TCP while the wizard waits for one.
        Add(Function() f.Visible, Sub() f.btnNext.PerformClick())
        Add(Function() CurrentStep(f) = 1, Sub() f.btnNext.PerformClick())
        ' The receiver is found by enumeration, the vPad by a keypress over TCP.
        ' Numbering: the receiver 1-3; the vPad 4-6 is over the capacity of 5 and refused, 4-5 kept.
        Add(Function() f.btnAgain.Visible AndAlso f.btnNext.Enabled, Sub() f.btnNext.PerformClick())
        Add(Function() CurrentStep(f) = 3, Sub()
                                             f.txtEndKey.Text = "3"
                                             f.UseView.Items(1).Selected = True
                                             f.txtStartKey.Text = "4"
                                             f.txtEndKey.Text = "6"
                                             f.UseView.Items(0).Selected = True
                                             f.UseView.Items(1).Selected = True
                                             f.txtStartKey.Text = "4"
                                             f.txtEndKey.Text = "5"
                                             f.btnNext.PerformClick()
                                         End Sub)
        ' Poll test: a keypress of the receiver lands in the poll list, then Finish.
        Add(Function() CurrentStep(f) = 4, Sub()
                                             f.btnTest.PerformClick()
                                             m_oDevice.Press(0, "2", "3")
                                             Pump(500)
                                             bTest = f.PollView.Items.Count = 1 AndAlso f.PollView.Items(0).SubItems(3).Text = "3"
                                             f.btnNext.PerformClick()
                                         End Sub)
        lMessages.Clear()
        OnUi(Sub() m_oWizard.ShowSetup())
        OnUi(Sub() oTimer.Dispose())
        Assert.Single(lMessages)
        Assert.True(bTest)
        Assert.False(m_oWizard.Cancelled)
        Assert.True(m_oWizard.RangeChanged)
        OnUi(Sub() f.ClearObjects())

        NewWizard()
        Assert.Equal({"ResponseCard Fixed ID " & USB & " 1-3", "Turning vPad " & m_iPort & " 4-5"}, m_oWizard.ConfigurationSummary.Where(Function(t) t.InUse).Select(Function(t) t.DeviceType & " " & t.Location & " " & t.StartNum & "-" & t.EndNum))
    End Sub

    <Fact>
    Public Sub PollSlide_TakesReceiverAndVPadAnswersInRange_MultiDigitTextCommentsAndFlags()
        NewPollingWizard()
        OnUi(Sub() m_oWizard.StartPolling(TPRespDeviceWiz.SlideTypes.Standard, 1, False, 1, 4))
        Dim oPad As Pad = ConnectPad("ABC")
        Assert.Contains("vp2ARQPI_|4_]", oPad.Received())
        Assert.Contains("vp2SETMODE_|1_]", oPad.Received())
        Press("3", "2")
        Press("1", "9")
        oPad.Client.Send("vp2DATA_|ABC_|4_|3_]")
        WaitFor(Function() m_lEvents.Count = 2)
        OnUi(Sub() m_oWizard.EndPolling())
        Assert.Equal({"response " & USB & " 3 2 -", "response " & m_iPort & " 4 3 ABC"}, m_lEvents)
        Assert.Equal(USB & ",1,3,-;-;2;\" & m_iPort & ",4,5,3;-;", m_oWizard.GetResponses()(0))
        Assert.Equal(2, m_oWizard.ResponseCount)

        ' Three answers a keypad, no duplicates: the newest first.
        OnUi(Sub() m_oWizard.StartPolling(TPRespDeviceWiz.SlideTypes.Standard, 3, False, 1, 9))
        Press("1", "1") : Press("1", "3") : Press("1", "1")
        OnUi(Sub() m_oWizard.EndPolling())
        Assert.StartsWith(USB & ",1,3,13;", m_oWizard.GetResponses()(0))

        ' Text: the separators are kept as placeholders; comments and flags raise their events.
        m_lEvents.Clear()
        OnUi(Sub() m_oWizard.StartPolling(TPRespDeviceWiz.SlideTypes.Textual))
        oPad.Client.Send("vp2TEXT_|ABC_|4_|a,b;c_]")
        oPad.Client.Send("vp2QUES_|ABC_|4_|why_]")
        oPad.Client.Send("vp2FLAG_|ABC_|4_|x_]")
        WaitFor(Function() m_lEvents.Count = 3)
        OnUi(Sub() m_oWizard.EndPolling())
        Assert.Equal({"response " & m_iPort & " 4 a|cma|b|smicln|c ABC", "question 4 why", "flag 4 x"}, m_lEvents)
        Assert.EndsWith(m_iPort & ",4,5,a|cma|b|smicln|c;-;", m_oWizard.GetResponses()(0))

        ' A zero-based slide takes 0 as its first answer; the moment-to-moment slide after it is
        ' one-based again: 5, 4, 4 give a mean of 1.33 on the -2..+2 scale.
        OnUi(Sub() m_oWizard.StartPolling(TPRespDeviceWiz.SlideTypes.StandardZero, 1, False, 1, 4))
        Press("1", "0")
        OnUi(Sub() m_oWizard.EndPolling())
        Assert.StartsWith(USB & ",1,3,0;", m_oWizard.GetResponses()(0))
        OnUi(Sub() m_oWizard.StartPolling(TPRespDeviceWiz.SlideTypes.Moment2Moment))
        Press("1", "5") : Press("2", "4") : Press("3", "4")
        OnUi(Sub() m_oWizard.EndPolling())
        Assert.Equal(1.33, m_oWizard.GetMeanResponse())
    End Sub

    <Fact>
    Public Sub DeviceList_MapsIDsToNumbers_AndTheEnterpriseManagerDropsUnlicensedDevices()
        WriteSettings("", Location("ResponseCard Fixed ID", 1, 3, USB) & Location("Turning vPad", 4, 5, "PORT"))
        NewWizard()
        ' Without a list, new IDs take the next numbers; a vPad sends its participant's names.
        OnUi(Sub() m_oWizard.StartPolling(TPRespDeviceWiz.SlideTypes.Standard))
        Press("00AA11", "1")
        Dim oPad As Pad = ConnectPad("PAD9")
        WaitFor(Function() m_oWizard.AutoParticipantInfo(1).ParticipantInfoList.Contains("Last" & vbTab & "First" & vbTab & "PAD9"))
        Assert.Equal("AA11", m_oWizard.GetDeviceHash()(USB & ":1"))
        Assert.Equal("PAD9", m_oWizard.GetDeviceHash()(m_iPort & ":4"))
        m_oWizard.ClearDeviceHash()
        Assert.Empty(m_oWizard.GetDeviceHash())

        ' With a list, listed IDs keep their places and one not on it gets no number.
        m_lEvents.Clear()
        Dim tList() As TPRespDeviceWiz.DeviceIDList = {New TPRespDeviceWiz.DeviceIDList With {.Location = USB, .DeviceIDs = "00AA11,BB22,", .StartNum = 1, .EndNum = 3}}
        Assert.True(m_oWizard.SetHashTableFromList(tList))
        Press("BB22", "1")
        Press("CC33", "1")
        OnUi(Sub() m_oWizard.EndPolling())
        Assert.Equal({"response " & USB & " 2 1 BB22"}, m_lEvents)
        Dispose()

        ' The licence server refuses every device: their answers are dropped.
        m_lEvents.Clear()
        WriteSettings("", Location("ResponseCard Fixed ID", 1, 5, USB))
        NewWizard(True)
        OnUi(Sub() m_oWizard.StartPolling(TPRespDeviceWiz.SlideTypes.Standard))
        Press("AA11", "1")
        OnUi(Sub() m_oWizard.EndPolling())
        Assert.Empty(m_lEvents)
        Assert.Contains("AA11", m_oWizard.GetUnlicensedDevices().Cast(Of String))
    End Sub

    <Fact>
    Public Sub VPadMessages_GoToOnePadOrAll_AndAPadOverTheRangeIsRejected()
        NewPollingWizard()
        ' The bytes of what each side receives are its text.
        Dim lBytesNotText As New Concurrent.ConcurrentBag(Of String)
        AddHandler Setup().vPadHost.OnDataIn, Sub(e) If Text.Encoding.ASCII.GetString(e.textB) <> e.text Then lBytesNotText.Add(e.text)
        Dim lPads As List(Of Pad) = {"P1", "P2"}.Select(Function(s) ConnectPad(s)).ToList()
        AddHandler lPads(1).Client.OnDataIn, Sub(e) If Text.Encoding.ASCII.GetString(e.textB) <> e.text Then lBytesNotText.Add(e.text)
        OnUi(Sub() Pump(600))
        Dim oFourth As New Pad(m_iPort)
        WaitFor(Function() oFourth.Received() <> "")
        Assert.Equal("vp2REJECT_]", oFourth.Received())
        OnUi(Sub() m_oWizard.SendTextMessage("just you", "P2"))
        OnUi(Sub() m_oWizard.SendTextMessage("everyone"))
        WaitFor(Function() lPads.All(Function(p) p.Received().Contains("vp2MSG_|everyone_]")))
        Assert.Equal({False, True}, lPads.Select(Function(p) p.Received().Contains("vp2MSG_|just you_]")))
        Assert.Empty(lBytesNotText)
        Assert.Equal({"presenter just you", "presenter everyone"}, m_lEvents)
        ' The host drops every pad and listens again. A pad reads the disconnect marker only when the
        ' host's asynchronous send of it ends before the host closes the socket.
        OnUi(Sub() m_oWizard.DisconnectVPads())
        Assert.Equal(0, Setup().vPadHost.ConnectionCount)
        Assert.True(Setup().vPadHost.Listening)
    End Sub

    ''' <summary>
    ''' A pad that closes its socket without the disconnect marker: once the poll-mode sends of the
    ''' next slides fail, the host ends that connection as an abrupt disconnection and frees its id
    ''' for the next pad.
    ''' </summary>
    <Fact>
    Public Sub VPadThatGoesAway_IsAnAbruptDisconnection_ItsIdFreed()
        NewPollingWizard()
        Dim lEvents As New List(Of String)
        AddHandler Setup().vPadHost.OnError, Sub(e) lEvents.Add("error " & e.connectionId & " " & e.description)
        AddHandler Setup().vPadHost.OnConnected, Sub(e) lEvents.Add("connected " & e.connectionId)
        OnUi(Sub() m_oWizard.StartPolling(TPRespDeviceWiz.SlideTypes.Standard))
        Dim oGone As New TcpClient("127.0.0.1", m_iPort)
        WaitFor(Function() oGone.Available > 0)
        oGone.Client.LingerState = New LingerOption(True, 0)
        oGone.Close()
        WaitFor(Function()
                    OnUi(Sub()
                             m_oWizard.EndPolling()
                             m_oWizard.StartPolling(TPRespDeviceWiz.SlideTypes.Standard)
                         End Sub)
                    Return lEvents.Count > 1
                End Function)
        ' The host drops the ended connection within its reclaim interval; the next pad takes its id.
        WaitFor(Function() Setup().vPadHost.ConnectionCount = 0)
        ConnectPad("P2")
        Assert.Equal({"connected 1", "error 1 Abrupt disconnection", "connected 1"}, lEvents)
    End Sub

    ''' <summary>The host drops a pad: its id is freed once, so the next two pads get two ids.</summary>
    <Fact>
    Public Sub VPadDroppedByTheHost_ItsIdFreedOnce()
        NewPollingWizard()
        Dim lEvents As New List(Of String)
        AddHandler Setup().vPadHost.OnConnected, Sub(e) lEvents.Add("connected " & e.connectionId)
        ConnectPad("P1")
        ConnectPad("P2")
        OnUi(Sub() Setup().vPadHost.Disconnect(1))
        WaitFor(Function() Setup().vPadHost.ConnectionCount = 1)
        Dim lNext As New List(Of TcpClient) From {New TcpClient("127.0.0.1", m_iPort)}
        WaitFor(Function() lEvents.Count = 3)
        lNext.Add(New TcpClient("127.0.0.1", m_iPort))
        WaitFor(Function() lEvents.Count = 4)
        Assert.Equal({"connected 1", "connected 2", "connected 1", "connected 3"}, lEvents)
    End Sub

    ''' <summary>
    ''' A pad whose host name does not resolve can still connect to a host after; one that changes
    ''' its local port while connected connects again; and one sends the bytes it is given as they
    ''' are, then disconnects quietly when its host ended the connection.
    ''' </summary>
    <Fact>
    Public Sub VPadClient_ConnectsAfterAFailedLookup_AgainWhenItsLocalPortChanges_AndEndsAfterItsHost()
        NewPollingWizard()
        Dim lEvents As New List(Of String)
        AddHandler Setup().vPadHost.OnConnected, Sub(e) lEvents.Add("connected")
        Dim oPad As New vPadClientAPI()
        Assert.ThrowsAny(Of Exception)(Sub() oPad.Connect("no-such-host.invalid", m_iPort))
        oPad.Connect("127.0.0.1", m_iPort)
        WaitFor(Function() lEvents.Count = 1)
        oPad.LocalPort = 1002
        WaitFor(Function() lEvents.Count = 2)
        Dim oPeer As New TcpListener(IPAddress.Loopback, 0)
        oPeer.Start()
        Dim oEnded As New vPadClientAPI()
        oEnded.Connect("127.0.0.1", CType(oPeer.LocalEndpoint, IPEndPoint).Port)
        Using oHost As TcpClient = oPeer.AcceptTcpClient()
            WaitFor(Function() oEnded.Connected)
            oEnded.DataToSendB = New Byte() {200, 65}
            Assert.Equal(New Byte() {200, 65}, New BinaryReader(oHost.GetStream()).ReadBytes(2))
            oHost.GetStream().Write(Text.Encoding.ASCII.GetBytes("#?$%Command:Disconnect%$?#"), 0, 26)
            WaitFor(Function() Not oEnded.Connected)
        End Using
        oPeer.Stop()
        oEnded.Disconnect()
    End Sub

    ''' <summary>A UDP client receives the datagrams sent to the local port it was given, as text and as bytes.</summary>
    <Fact>
    Public Sub VPadUDP_ReceivesOnItsLocalPort()
        Dim oFree As New UdpClient(0)
        Dim iPort As Integer = CType(oFree.Client.LocalEndPoint, IPEndPoint).Port
        oFree.Close()
        Dim sIn As String = Nothing
        Dim oUdp As New vPadUDP With {.LocalPort = iPort, .AcceptData = True}
        AddHandler oUdp.OnDataIn, Sub(e) sIn = e.Datagram & "|" & Text.Encoding.ASCII.GetString(e.DatagramB)
        oUdp.Active = True
        Using oSender As New UdpClient()
            oSender.Send(Text.Encoding.ASCII.GetBytes("vp2PING_]"), 9, "127.0.0.1", iPort)
            WaitFor(Function() sIn IsNot Nothing)
        End Using
        oUdp.Active = False
        Assert.Equal("vp2PING_]|vp2PING_]", sIn)
    End Sub

    <Fact>
    Public Sub RFMatchingAndChannels_GoToTheReceiver()
        NewPollingWizard()
        OnUi(Sub() m_oWizard.StartMatching())
        Assert.True(m_oWizard.MatchingOpen)
        OnUi(Sub() m_oWizard.EndMatching())
        Assert.False(m_oWizard.MatchingOpen)
        Assert.Equal(1, m_oWizard.GetRFCount())
        Assert.Equal("07", m_oWizard.GetRFChannels())
    End Sub
End Class
