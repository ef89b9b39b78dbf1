' Drives the last steps of a setup wizard form for response devices: scanning COM1 to COM32,
' listing configured locations with their keypad ranges and channels, and opening or closing
' matching and polling sessions. The m_tLocInfo array is the shared record of locations, and a
' ListViewItem's Tag holds either its row index as text or a device tag that picks an icon.
' SetChannels pushes each location's configured channel to the matching USB receiver, and it runs
' before every matching or polling start. Closing the form goes through ExitSetup, which stops any
' running test before asking whether to leave.
Imports ResponsiveInnovations
Imports System.Threading

Partial Friend Class frmSetup
    Inherits System.Windows.Forms.Form


    Private Sub ShowSummary()
        ' Set before anything else so that a close after this point skips the exit confirmation in
        ' ExitSetup.
        m_bFinished = True

        btnNext.Enabled = False
        btnBack.Enabled = False
        picStep(m_iCurStep).Visible = False
        ' Lets the disabled buttons and hidden step picture repaint before the list is rebuilt.
        Application.DoEvents()

        Dim intI As Integer
        Dim Item As ListViewItem

        SumView.Items.Clear()
        For intI = 0 To UBound(m_tLocInfo)
            If m_tLocInfo(intI).InUse Then
                ' Maps each display name to a short tag stored on the location, and that tag later
                ' picks the icon. Several names include the text for the FixedID or ProgID keys,
                ' so they match only in the current display language. Any name not listed falls to
                ' "vpad".
                Select Case m_tLocInfo(intI).Type
                    Case "ResponseCard", "ResponseCard " & _
                          DISPLAYTEXT("FixedID").ToString, _
                          "ResponseCard " & _
                          DISPLAYTEXT("ProgID").ToString
                        m_tLocInfo(intI).Tag = "rcard"
                    Case "H-ITT High Speed " & _
                          DISPLAYTEXT("FixedID").ToString
                        m_tLocInfo(intI).Tag = "hitt"
                    Case "PRS", "PRS " & _
                          DISPLAYTEXT("FixedID").ToString, _
                          "PRS " & _
                          DISPLAYTEXT("ProgID").ToString
                        m_tLocInfo(intI).Tag = "prs"
                    Case "CPS", "CPS Standard", _
                          "CPS " & _
                          DISPLAYTEXT("FixedID").ToString
                        m_tLocInfo(intI).Tag = "cps"
                    Case "Reply Standard", "Reply UK/EU"
                        m_tLocInfo(intI).Tag = "standard"
                    Case "Reply EZ"
                        m_tLocInfo(intI).Tag = "ez"
                    Case "Reply DL"
                        m_tLocInfo(intI).Tag = "dl"
                    Case Else
                        m_tLocInfo(intI).Tag = "vpad"
                End Select

                Item = SumView.Items.Add(m_tLocInfo(intI).Type, _
                                         GetImgIndexFromTag( _
                                           m_tLocInfo(intI).Tag))
                Item.SubItems.Add(m_tLocInfo(intI).Location)
                Item.SubItems.Add( _
                          CStr(m_tLocInfo(intI).StartNum) & _
                          " - " & _
                          CStr(m_tLocInfo(intI).EndNum))
                ' A channel of zero or less means the location has no channel, so the column reads
                ' NA.
                If m_tLocInfo(intI).Channel > 0 Then
                    Item.SubItems.Add(m_tLocInfo(intI).Channel.ToString)
                Else
                    Item.SubItems.Add("NA")
                End If
            End If
        Next

        lblCapSummary.Text = _
            DISPLAYTEXT("Setup-LicCap") & " " & m_iCurCap

        pnlSummary.BringToFront()
        pnlSummary.Visible = True

        Item = Nothing
    End Sub
    ''' <summary>
    ''' Turns a tag from ShowSummary into an image index in the list views' image list. A tag not
    ''' listed here returns 0, the Integer default, because no Case matches and nothing is returned.
    ''' </summary>
    Private Function GetImgIndexFromTag(ByVal Tag As String _
                                       ) As Integer
        Select Case Tag
            Case "rcard"
                Return 6
            Case "hitt"
                Return 7
            Case "prs"
                Return 5
            Case "cps"
                Return 2
            Case "standard"
                Return 1
            Case "ez"
                Return 4
            Case "dl"
                Return 3
            Case "vpad"
                Return 8
        End Select
    End Function
    Private Sub frmSetup_FormClosing(ByVal sender As Object, _
                                     ByVal e As _
                                      System.Windows.Forms.FormClosingEventArgs) _
                                Handles Me.FormClosing
        ' While m_bOnHold is set the form cannot be closed at all. Otherwise ExitSetup decides,
        ' and its True result cancels the close.
        If m_bOnHold Then
            e.Cancel = True
        Else
            e.Cancel = ExitSetup()
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the caller should stay open. If a test is running, shown by the button
    ''' text not being the start caption, polling, the poll timer and the magnifier form are all
    ''' stopped first. Before ShowSummary has set m_bFinished, the user is asked to confirm. No
    ''' keeps the wizard open, and Yes marks it cancelled and returns False.
    ''' </summary>
    Public Function ExitSetup() As Boolean
        If btnTest.Text <> DISPLAYTEXT("Setup-StartTest") Then
            EndPolling()
            tmrNewPollItem.Stop()
            If Not (m_frmMag Is Nothing) Then
                m_frmMag.Close()
                m_frmMag = Nothing
            End If
            btnTest.Text = DISPLAYTEXT("Setup-StartTest")
        End If
        If Not m_bFinished Then
            If MessageBox.Show(DISPLAYTEXT("Setup-MsgExit1") & _
                   vbCrLf & DISPLAYTEXT("Setup-MsgExit2"), _
                   "DraleZa", _
                   MessageBoxButtons.YesNo, _
                   MessageBoxIcon.Question, _
                   MessageBoxDefaultButton.Button2) = DialogResult.No Then
                Return True
            Else
                _Cancelled = True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Probes COM1 to COM32 one at a time with the first SCOM object, adding a row for each port
    ''' whose status is ready, unavailable or in use. Ports with any other status are left out.
    ''' m_bMoveOn can be set from another handler during DoEvents to stop the scan early, and it is
    ''' cleared again at the end.
    ''' </summary>
    Public Sub SearchPorts()
        Dim Item As ListViewItem
        Dim intI As Integer

        PBar.Value = 0
        PBar.Maximum = 32
        Me.Text = "DraleZa - " & _
                  DISPLAYTEXT("Setup-SearchingCOMPorts")

        lblSearchCOM.Visible = True
        m_bMoveOn = False
        PBar.Visible = True

        PortView.Items.Clear()

        Application.DoEvents()
        Thread.Sleep(500)

        For intI = 1 To 32
            If m_bMoveOn Then Exit For

            PBar.Value = intI
            Application.DoEvents()
            SCOM(0).CommPort = "COM" & CStr(intI)
            ' Opening the port fills PortStatus. That status is then compared with "Connected" and
            ' with two display strings, so it must match them exactly.
            SCOM(0).PortOpen = True
            Select Case SCOM(0).PortStatus
                Case "Connected"
                    Item = PortView.Items.Add("COM" & _
                                              CStr(intI), 9)
                    Item.Tag = "COM" & CStr(intI)
                    Item.UseItemStyleForSubItems = False
                    Item.SubItems.Add( _
                           DISPLAYTEXT("Setup-ReadyToSearch"))
                    Item.SubItems(1).ForeColor = Color.Green
                    ' Only a usable port starts out checked, and it is closed again straight away
                    ' so the later search can open it.
                    Item.Checked = True
                    SCOM(0).PortOpen = False
                Case DISPLAYTEXT("Setup-CouldNotModifyConfig").ToString
                    Item = PortView.Items.Add("COM" & _
                                              CStr(intI), 10)
                    Item.Tag = "COM" & CStr(intI)
                    Item.UseItemStyleForSubItems = False
                    Item.SubItems.Add( _
                           DISPLAYTEXT("Setup-UnAvail"))
                    Item.SubItems(1).ForeColor = Color.IndianRed
                Case DISPLAYTEXT("Setup-AccessDenied").ToString
                    Item = PortView.Items.Add("COM" & _
                                              CStr(intI), 10)
                    Item.UseItemStyleForSubItems = False
                    Item.Tag = "COM" & CStr(intI)
                    Item.SubItems.Add( _
                           DISPLAYTEXT("Setup-InUse"))
                    Item.SubItems(1).ForeColor = Color.IndianRed
            End Select
            ' The short pause between ports, with the pause before the loop, gives the progress
            ' bar and status label time to show.
            Thread.Sleep(200)
        Next

        Item = Nothing
        m_bMoveOn = False

        lblSearchCOM.Visible = False
        ' An empty list shows the no-ports picture and message in place of the port list.
        If PortView.Items.Count = 0 Then
            Image1.Visible = True
            lblNoPorts.Visible = True
        Else
            Image1.Visible = False
            lblNoPorts.Visible = False
        End If

        Me.Text = "DraleZa - " & _
                  DISPLAYTEXT("Setup-RDWiz")

        PBar.Visible = False
    End Sub
    ''' <summary>
    ''' Rebuilds the location list from m_tLocInfo and fills the start key, end key and channel
    ''' boxes from the first row. Each row's Tag is its index in m_tLocInfo, which later handlers
    ''' read back with Val. With SetDefaults set, DefaultKeypadNumbers runs first, so the boxes show
    ''' the new defaults.
    ''' </summary>
    Public Sub FillUseView(ByVal SetDefaults As Boolean)
        Dim intI As Integer
        Dim Item As ListViewItem

        UseView.Tag = "0"
        UseView.Items.Clear()
        If SetDefaults Then
            DefaultKeypadNumbers()
        End If
        For intI = 0 To UBound(m_tLocInfo)
            If m_tLocInfo(intI).InUse Then
                Item = UseView.Items.Add( _
                           m_tLocInfo(intI).Type, _
                           GetImgIndexFromTag( _
                             m_tLocInfo(intI).Tag))
                Item.SubItems.Add( _
                               m_tLocInfo(intI).Location)
                Item.Tag() = intI.ToString
                ' Grouping stays checked only while every listed location's text contains the
                ' Fixed display text. The first location without it clears the checkbox.
                If Item.Text.IndexOf(DISPLAYTEXT("Setup-Fixed")) = -1 _
                      And chkGroupLocs.Checked Then
                    chkGroupLocs.Checked = False
                End If
            End If
        Next

        ' Stops UseView_SelectedIndexChanged from reacting while the first row is selected by
        ' code, so AdjustKeypadNumbers is not run against half-filled boxes.
        m_bSkipChange = True
        If UseView.Items.Count <> 0 Then
            txtEndKey.ReadOnly = False
            txtStartKey.ReadOnly = False
            txtChannel.ReadOnly = False
            UseView.Items(0).Selected = True
            txtStartKey.Text = _
                m_tLocInfo(CInt(Val(UseView.Items(0).Tag))).StartNum.ToString
            txtEndKey.Text = _
                m_tLocInfo(CInt(Val(UseView.Items(0).Tag))).EndNum.ToString
            SetChannelText(CInt(Val(UseView.Items(0).Tag)))
        Else
            ' With no locations, the boxes show "-" and are read-only.
            txtEndKey.Text = "-"
            txtEndKey.ReadOnly = True
            txtStartKey.Text = "-"
            txtStartKey.ReadOnly = True
            txtChannel.Text = "-"
            txtChannel.ReadOnly = True
        End If

        m_bSkipChange = False
        Item = Nothing
    End Sub
    ''' <summary>
    ''' Finds the first in-use location whose Location matches exactly, copies its range and channel
    ''' into the boxes and returns True. It returns False and leaves the boxes unchanged when
    ''' nothing matches.
    ''' </summary>
    Public Function FindLocInfo(ByVal CurLocation As String) As Boolean
        Dim intI As Integer

        For intI = 0 To UBound(m_tLocInfo)
            If m_tLocInfo(intI).InUse Then
                If CurLocation = _
                      m_tLocInfo(intI).Location Then
                    txtStartKey.Text = _
                        m_tLocInfo(intI).StartNum
                    txtEndKey.Text = _
                        m_tLocInfo(intI).EndNum
                    SetChannelText(intI)
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    Private Sub PortView_ItemCheck(ByVal sender As Object, _
                                   ByVal e As _
                                    System.Windows.Forms.ItemCheckEventArgs) _
                             Handles PortView.ItemCheck
        ' Blocks checking any port whose status column is not the ready text and tells the user
        ' why. Unchecking is always allowed.
        If PortView.Items(e.Index()).SubItems(1).Text <> _
              DISPLAYTEXT("Setup-ReadyToSearch") _
              And e.NewValue = CheckState.Checked Then
            e.NewValue = CheckState.Unchecked
            MessageBox.Show(DISPLAYTEXT("Setup-MsgNotAbleToSearchPort"), _
                            "DraleZa", MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Starts or stops the search animation timer. When stopping, it resets the picture to frame 0
    ''' and records "0" in its Tag as the current frame.
    ''' </summary>
    Private Sub SearchAnimation(ByVal Play As Boolean)
        tmrSearch.Enabled = Play
        If Not Play Then
            imgSearch.Image = imgListSearch.Images(0)
            imgSearch.Tag = "0"
        End If
    End Sub
    Private Sub UseView_SelectedIndexChanged(ByVal sender As Object, _
                                             ByVal e As System.EventArgs) _
                                Handles UseView.SelectedIndexChanged
        Dim intLocIndex As Integer

        ' Skipped while FillUseView selects a row by code. Otherwise any pending edits are applied
        ' through AdjustKeypadNumbers before the boxes switch to the newly selected location.
        If m_bSkipChange Then Exit Sub

        If m_bAdjust Then AdjustKeypadNumbers()
        If UseView.SelectedItems.Count > 0 Then
            intLocIndex = CInt(Val( _
                          UseView.SelectedItems(0).Tag))
            txtStartKey.Text = _
                m_tLocInfo(intLocIndex).StartNum
            txtEndKey.Text = _
                m_tLocInfo(intLocIndex).EndNum
            SetChannelText(intLocIndex)
        End If
    End Sub
    ''' <summary>
    ''' Shows a location's channel and the allowed range, which is always 1 to 82 here and is stored
    ''' in m_iChannelMin and m_iChannelMax for later checks. A channel of 0 or less disables the box
    ''' and shows NA.
    ''' </summary>
    Private Sub SetChannelText(ByVal Index As Integer)
        If m_tLocInfo(Index).Channel > 0 Then
            m_iChannelMin = 1
            m_iChannelMax = 82

            txtChannel.Text = _
                    CType(m_tLocInfo(Index).Channel, String)
            txtChannel.Enabled = True

            lblChannels.Text = DISPLAYTEXT("Setup-Channel") & " (" & _
                               m_iChannelMin & " - " & _
                               m_iChannelMax & "):"
        Else
            txtChannel.Text = "NA"
            txtChannel.Enabled = False
            lblChannels.Text = DISPLAYTEXT("Setup-Channel") & " (NA):"
        End If
    End Sub
    ''' <summary>
    ''' Counts the receivers whose Type is "RF". Nothing is enumerated here, so the count reflects
    ''' the last enumeration.
    ''' </summary>
    Public Function GetRFCount() As Integer
        Dim intCount As Integer
        Dim intI As Integer

        intCount = 0
        For intI = 0 To RIAPI.Count() - 1
            If RIAPI.Type(intI) = "RF" Then
                intCount += 1
            End If
        Next

        Return intCount
    End Function
    ''' <summary>
    ''' Builds a comma-separated list of RF receiver channels after pushing the configured channels
    ''' with SetChannels. Substring(1) drops the first character of each three-digit channel, so
    ''' "042" and "005" give "42, 05".
    ''' </summary>
    Public Function GetRFChannels() As String
        GetRFChannels = ""
        Dim intCount As Integer
        Dim intI As Integer

        intCount = 0
        If RIAPI.Count > 0 Then SetChannels()
        For intI = 0 To RIAPI.Count() - 1
            If RIAPI.Type(intI) = "RF" Then
                intCount += 1

                If intCount > 1 Then
                    GetRFChannels += ", "
                End If

                GetRFChannels += RIAPI.Channel(intI).Substring(1)
            End If
        Next
    End Function
    ''' <summary>
    ''' Enumerates receivers only when none are known yet. If enumeration still finds none, matching
    ''' is not started and m_bMatchingOpen stays False.
    ''' </summary>
    Public Sub StartMatching()
        If Not m_bInitialized Then
            InitializePolling()
        End If
        If RIAPI.Count > 0 Then
            SetChannels()
            m_bMatchingOpen = True
            RIAPI.StartMatching()
        Else
            If RIAPI.Enumerate() > 0 Then
                SetChannels()
                m_bMatchingOpen = True
                RIAPI.StartMatching()
            End If
        End If
    End Sub
    Public Sub EndMatching()
        If RIAPI.Count > 0 Then
            m_bMatchingOpen = False
            RIAPI.EndMatching()
        Else
            If RIAPI.Enumerate() > 0 Then
                m_bMatchingOpen = False
                RIAPI.EndMatching()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Feedback is cleared and polling is set up once. Every device is then put in receiver mode
    ''' before indefinite polling starts, enumerating first if no receivers are known. Serial ports
    ''' are opened after ClearData, and the keypad location, if any, gets the current poll mode. The
    ''' start time in ticks and m_bPollingOpen are set last.
    ''' </summary>
    Public Sub StartPolling()
        Dim intI As Integer
        Dim intJ As Integer

        m_aFeedBack.Clear()
        If Not m_bInitialized Then
            InitializePolling()
        End If
        If RIAPI.Count > 0 Then
            SetChannels()
            For intI = 0 To m_oRIDevice.Count - 1
                m_oRIDevice.ReceiveMode(intI) = _
                  RIDevice.ReceiverMode.Receiver
            Next
            RIAPI.StartPolling( _
              RIDevice.PollingMode.Indefinite)
        Else
            If RIAPI.Enumerate() > 0 Then
                SetChannels()
                For intI = 0 To m_oRIDevice.Count - 1
                    m_oRIDevice.ReceiveMode(intI) = _
                      RIDevice.ReceiverMode.Receiver
                Next
                RIAPI.StartPolling( _
                  RIDevice.PollingMode.Indefinite)
            End If
        End If
        ClearData()
        For intJ = 0 To m_iSCOMs - 1
            If Not SCOM(intJ).PortOpen Then
                SCOM(intJ).PortOpen = True
            End If
        Next

        If m_ivPadLocationIndex > -1 Then
            SendPollMode()
        End If

        _PollingStartTime = Now.Ticks
        m_bPollingOpen = True
    End Sub
    ''' <summary>
    ''' For each receiver that reports a channel, it finds the location registered as "USB[serial]"
    ''' in m_sLocIndex and uses that position as an index into m_tLocInfo. When the numeric values
    ''' differ, it writes the configured channel as three digits. For example, 7 becomes "007", 42
    ''' becomes "042" and 100 stays "100". Receivers with no matching location keep their current
    ''' channel.
    ''' </summary>
    Private Sub SetChannels()
        Dim intCurRCardIndex As Integer
        Dim strChannel As String
        Dim intI As Integer

        For intI = 0 To RIAPI.Count - 1
            If RIAPI.Channel(intI) <> "n/a" Then
                intCurRCardIndex = _
                     Array.IndexOf(m_sLocIndex, _
                          "USB[" & RIAPI.SerialNumber(intI) & _
                            "]")

                'If couldn't find the index send it out with the default channel number.
                If intCurRCardIndex > -1 Then
                    'is a RF mode
                    If Val(RIAPI.Channel(intI)) <> _
                             m_tLocInfo(intCurRCardIndex).Channel Then
                        'The current config file channel and the reg created channels are different.
                        If m_tLocInfo(intCurRCardIndex).Channel < 10 Then
                            strChannel = "00" & _
                                         m_tLocInfo(intCurRCardIndex). _
                                           Channel.ToString
                        Else
                            If m_tLocInfo(intCurRCardIndex).Channel < 100 Then
                                strChannel = "0" & _
                                              m_tLocInfo(intCurRCardIndex). _
                                                Channel.ToString
                            Else
                                strChannel = m_tLocInfo(intCurRCardIndex). _
                                                Channel.ToString
                            End If
                        End If
                        RIAPI.Channel(intI) = strChannel
                    End If
                End If
            End If  'If RIAPI.Channel(intI) <> "n/a"
        Next
    End Sub
    ''' <summary>
    ''' Closes every open serial port and ends receiver polling if any receivers are known. m_eMode
    ''' is set to silent before SendPollMode, so the keypad location, when there is one, is sent the
    ''' silent mode rather than the mode used while polling.
    ''' </summary>
    Public Sub EndPolling()
        Dim intJ As Integer

        'Release the serial ports
        For intJ = 0 To m_iSCOMs - 1
            If SCOM(intJ).PortOpen Then
                SCOM(intJ).PortOpen = False
            End If
        Next
        If RIAPI.Count > 0 Then
            RIAPI.EndPolling()
        End If
        m_bPollingOpen = False
        m_eMode = vpPollMode.vpSilent
        If m_ivPadLocationIndex > -1 Then
            SendPollMode()
        End If
    End Sub

End Class
