' Event handlers for a multi-step setup wizard form that chooses response device brands and serial
' ports, tests devices by polling them, and saves the choices. m_iCurStep together with ChangeStep
' drives step navigation, and the summary buttons jump straight to a given step. m_bOnHold keeps
' guarded handlers from running on top of each other. m_bMoveOn lets buttons tell a running search
' or identify loop to stop waiting. During a test, tmrNewPollItem_Tick drains m_aNewPollItems into
' PollView, and the selected row is mirrored to the magnify window when one is open.
Partial Friend Class frmSetup
    Inherits System.Windows.Forms.Form

    Public Delegate Sub IsRespsEventHandler()
    Public Delegate Sub NewCommandEventHandler(ByVal CmdString As String)
    ''' <summary>
    ''' LocInfo is passed ByRef, so a handler can change the caller's location record in place.
    ''' </summary>
    Public Delegate Sub NewDataEventHandler(ByRef LocInfo As TPRDWOther.LocationInfo, ByVal PadNum As Integer, ByVal DevID As String, ByVal Response As String)
    Public Delegate Sub NewPresenterCommandEventHandler(ByVal CmdVal As Integer)

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Ignored while another guarded handler holds m_bOnHold.
        If m_bOnHold Then Exit Sub

        ' The Next caption doubles as state: when it reads Finish, the wizard is on its last step.
        If btnNext.Text <> DISPLAYTEXT.Item("Finish") Then
            ' Some step other than the last step
            If chkSerial.Checked = False And BrandView.Items(0).Checked = False And BrandView.Items(1).Checked = True _
                    And m_iCurStep = 0 Then
                ' On step 0 with serial unchecked, brand 0 unchecked and brand 1 checked, the
                ' counter is advanced here before ChangeStep runs. This lets the wizard pass over
                ' a step that those choices do not need.
                picStep(m_iCurStep).Visible = False
                m_iCurStep = m_iCurStep + 1
                Image1.Visible = True
                ' Tells the user no ports were found when the port list is empty.
                If PortView.Items.Count = 0 Then
                    lblNoPorts.Visible = True
                End If
                btnBack.Enabled = True
            End If
            ChangeStep(True) 'Adjust settings

        Else
            ' Final step
            m_bFinished = True
            ' A caption other than Start means a test is still running. Polling, the timer and the
            ' magnify window are stopped so nothing keeps arriving after the form closes.
            If btnTest.Text <> DISPLAYTEXT.Item("Setup-StartTest") Then
                EndPolling()
                tmrNewPollItem.Stop()
                If Not m_frmMag Is Nothing Then
                    m_frmMag.Close()
                    m_frmMag = Nothing
                End If
                btnTest.Text = DISPLAYTEXT("Setup-StartTest")
            End If

            ' Settings flags are mapped by BrandView index, so the list must keep at least these
            ' eight items in this order.
            m_oSettings.CheckvPad = BrandView.Items(0).Checked
            m_oSettings.CheckRC = BrandView.Items(1).Checked
            m_oSettings.CheckPRS = BrandView.Items(2).Checked
            m_oSettings.CheckHITT = BrandView.Items(3).Checked
            m_oSettings.CheckCPS = BrandView.Items(4).Checked
            m_oSettings.CheckReply = BrandView.Items(5).Checked
            m_oSettings.CheckEZ = BrandView.Items(6).Checked
            m_oSettings.CheckDL = BrandView.Items(7).Checked
            m_oSettings.UpdateSettings()
            ' The flag is cleared first, so InitializePolling runs only once per request.
            If m_bInitOnFinish Then
                m_bInitOnFinish = False
                InitializePolling()
            End If
            Me.Close() 'Unloads the form upon closing it.
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' During a port search or search loop, Cancel only sets m_bMoveOn to ask that loop to
        ' stop, instead of closing the form mid-search.
        If lblSearchCOM.Visible = True Or m_bSearching Then
            m_bMoveOn = True
        Else
            Me.Close()
        End If
    End Sub

    Private Sub btnChangeRange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeRange.Click
        ' Returns from the summary to step 2 with m_bLimitSteps set, and tags UseView with the
        ' same step number.
        m_iCurStep = 2
        UseView.Tag = "2"
        m_bLimitSteps = True
        m_bFinished = False
        pnlSummary.Visible = False
        ChangeStep(True)
        btnNext.Enabled = True
    End Sub

    Private Sub btnRunTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRunTest.Click
        ' Jumps to the test step and starts a test only if one is not already running, by calling
        ' the Test handler directly.
        m_iCurStep = 3
        pnlSummary.Visible = False
        ChangeStep(True)
        If btnTest.Text = DISPLAYTEXT("Setup-StartTest") Then btnTest_Click(btnTest, e)
        btnNext.Enabled = True
    End Sub

    Private Sub btnRestart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRestart.Click
        ' A full restart clears the collected objects and locations and shows the first step panel
        ' again.
        m_iCurStep = 0
        m_bFinished = False
        pnlSummary.Visible = False
        ClearObjects()
        ClearLocations()

        picStep(m_iCurStep).BringToFront()
        picStep(m_iCurStep).Visible = True
        btnAgain.Visible = False
        btnNext.Enabled = True
        m_bAdjust = True
    End Sub

    Private Sub SumView_KeyDown(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles SumView.KeyDown

        ' F5 rechecks the license capacity and ranges. The summary is shown again only when at
        ' least one location exists and the first one is in use.
        If e.KeyCode = Keys.F5 Then
            pnlSummary.Visible = False
            GetLicenseCapacity()
            CheckRanges()
            If UBound(m_tLocInfo) >= 0 Then
                If m_tLocInfo(0).InUse Then ShowSummary()
            End If
        End If
    End Sub

    Private Sub btnvPadPort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnvPadPort.Click
        Dim sInput As String
        Dim lPort As Int64

        If m_bOnHold Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        m_bOnHold = True

        ' The input defaults to 1001. A cancelled or non-numeric entry gives 0 from Val, and
        ' anything outside 1 to 65535 (for example 70000) also falls back to 1001.
        sInput = InputBox(DISPLAYTEXT("Setup-EntLocalPort"), "DraleZa", "1001")

        lPort = Val(sInput)
        If lPort < 1 Or lPort > 65535 Then lPort = 1001

        lblvPadPort.Text = CStr(lPort)
        m_oSettings.LocalvPadPort = lPort

        m_bOnHold = False
    End Sub

    Private Sub frmSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failure while formatting buttons is ignored so the form still loads its settings.
        Try
            FormatFormButtons(Me)
        Catch
        End Try
        lblvPadPort.Text = CStr(m_oSettings.LocalvPadPort)
        chkGroupLocs.Checked = m_oSettings.GroupLocations
    End Sub

    Private Sub PortView_KeyDown(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles PortView.KeyDown

        ' F5 rescans the ports under the hold flag, then resets the cursor that the search may
        ' have changed.
        If e.KeyCode = Keys.F5 Then
            If m_bOnHold Then Exit Sub
            m_bOnHold = True
            SearchPorts()
            m_bOnHold = False
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Sub btnMoveOn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveOn.Click
        m_bMoveOn = True
    End Sub

    Private Sub btnAgain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAgain.Click
        btnAgain.Visible = False
        IdentifyHardware()
    End Sub

    Private Sub UseView_KeyDown(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles UseView.KeyDown

        If m_bOnHold Then Exit Sub
        m_bOnHold = True
        ' Any key pressed in UseView refreshes the license capacity label.
        lblCapacity.Text = DISPLAYTEXT("Setup-CurLicCap") & " " & GetLicenseCapacity.ToString
        m_bOnHold = False
    End Sub

    Private Sub btnTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTest.Click
        If m_bOnHold Then Exit Sub

        m_bOnHold = True
        ' The caption decides whether this starts or stops a test.
        If btnTest.Text = DISPLAYTEXT("Setup-StartTest") Then
            m_bEnding = False

            'Setup to collet all inputs
            m_lRespAllowedPerDevice = 1
            ' On start: one response per device, answers up to 10, single poll mode. Queued items
            ' left from an earlier run are cleared before polling and the timer start.
            m_iHighAnswerNum = 10
            PollView.Items.Clear()

            m_eMode = vpPollMode.vpSingle

            m_aNewPollItems.Clear()
            StartPolling()
            tmrNewPollItem.Start()

            ' The magnify window is reused if it already exists and kept on top of other windows.
            If chkMag.Checked = True Then
                If m_frmMag Is Nothing Then
                    m_frmMag = New frmMagnify
                End If
                m_frmMag.Show()
                m_frmMag.TopMost = True
            End If

            btnTest.Text = DISPLAYTEXT("Setup-EndTest")
        Else
            If Not m_frmMag Is Nothing Then
                m_frmMag.Close()
                m_frmMag = Nothing
            End If
            ' Switches to silent mode before ending polling, then stops the timer that drains the
            ' queue.
            m_eMode = vpPollMode.vpSilent
            EndPolling()
            tmrNewPollItem.Stop()
            btnTest.Text = DISPLAYTEXT("Setup-StartTest")
        End If

        m_bOnHold = False
    End Sub

    Private Sub txtChannel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtChannel.TextChanged
        ' m_bSkipChange is set while code fills the boxes from a list selection. m_bForce stops
        ' that kind of change from being marked as a user adjustment.
        If m_bSkipChange Then Exit Sub 'Executed when the list box is changed, not the text. Messes up all of the boxes.
        If Not m_bForce Then m_bAdjust = True
        Try
            ' With nothing selected, SelectedItems(0) throws and the tag falls back to "0".
            txtStartKey.Tag = UseView.SelectedItems(0).Tag
        Catch ex As Exception
            txtStartKey.Tag = "0"
        End Try

    End Sub

    Private Sub chkSerial_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSerial.CheckedChanged
        m_oSettings.CheckSerial = chkSerial.Checked
        ' Turning serial off also unchecks every port, so no port stays selected without serial
        ' checking.
        If chkSerial.Checked = False Then
            Dim i As Integer
            For i = 0 To PortView.Items.Count - 1
                PortView.Items(i).Checked = False
            Next
        End If
    End Sub

    Private Sub BrandView_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles BrandView.ItemCheck
        Dim sVal As String
        ' ItemCheck fires before the change is applied, so setting e.NewValue cancels it.
        If e.NewValue = CheckState.Checked Then
            ' Checking brand 0 turns location grouping off.
            If e.Index = 0 And m_oSettings.GroupLocations Then
                chkGroupLocs.Checked = False
            End If
            sVal = m_oLicenseObj.DeviceRestriction
            Select Case sVal
                Case "A" 'Nothing needs to be done in this case.
                Case "B"
                    ' Restriction "B" allows only brands 0 and 1; checking index 2 or higher is
                    ' reverted and the user is told why.
                    If e.Index > 1 Then
                        e.NewValue = CheckState.Unchecked
                        MessageBox.Show(DISPLAYTEXT.Item("Setup-MsgLicRCVPOnly"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
            End Select
        End If
    End Sub

    Private Sub chkGroupLocs_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGroupLocs.CheckedChanged
        ' The grouping checkbox writes its value straight into the settings object.
        m_oSettings.GroupLocations = chkGroupLocs.Checked
    End Sub

    Private Sub tmrNewPollItem_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrNewPollItem.Tick
        Dim lvi As ListViewItem
        Dim oPItem As NewPollItem
        Dim lStartIndex As Integer = -1

        ' Each tick drains the whole queue in arrival order.
        While m_aNewPollItems.Count > 0
            oPItem = CType(m_aNewPollItems.Item(0), NewPollItem)
            ' The item is removed before it is processed, so one that throws below is dropped
            ' instead of blocking the loop.
            m_aNewPollItems.RemoveAt(0)
            lStartIndex = -1
            Try
                If PollView.Items.Count > 0 Then
                    For Each lvi In PollView.Items
                        ' A row matches on device number text and location. A match has its device
                        ' ID and response updated; otherwise a new row is added.
                        If lvi.Text = oPItem.DeviceNumber.ToString And lvi.SubItems(2).Text = oPItem.Location Then
                            lStartIndex = lvi.Index
                            Exit For
                        End If
                    Next
                End If

                If lStartIndex = -1 Then
                    lvi = PollView.Items.Add(oPItem.DeviceNumber, GetImgIndexFromTag(oPItem.Icon))

                    lvi.SubItems.Add(oPItem.DeviceID)
                    lvi.SubItems.Add(oPItem.Location)
                    ' The tag joins number and location with no separator, so device 12 at "Room
                    ' A" gives "12Room A".
                    lvi.Tag = oPItem.DeviceNumber & oPItem.Location

                    lvi.SubItems.Add(oPItem.Response)
                Else
                    lvi.SubItems(1).Text = oPItem.DeviceID
                    lvi.SubItems(3).Text = oPItem.Response
                End If

                ' Selecting the row raises SelectedIndexChanged, which forwards it to the magnify
                ' window.
                lvi.Selected = True
                lvi.EnsureVisible()
                lvi = Nothing

            Catch ex As Exception

            End Try
        End While
    End Sub

    Private Sub btnRefreshConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefreshConfig.Click
        If m_bOnHold Then Exit Sub

        m_bOnHold = True
        ' Rescans the ports under the hold flag, like F5 in the port list.
        SearchPorts()
        m_bOnHold = False

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub chkMag_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMag.CheckedChanged
        ' This only acts while polling is open. Checking it opens the magnify window and seeds it
        ' with the selected row; unchecking it closes and releases the window.
        If m_bPollingOpen Then
            If chkMag.Checked Then
                If m_frmMag Is Nothing Then
                    m_frmMag = New frmMagnify
                End If
                m_frmMag.Show()
                m_frmMag.TopMost = True

                If PollView.SelectedItems.Count > 0 Then
                    m_frmMag.AddNewItem(New NewPollItem(PollView.SelectedItems.Item(0).Text, _
                        PollView.SelectedItems.Item(0).SubItems(1).Text, PollView.SelectedItems.Item(0).SubItems(2).Text, _
                        PollView.SelectedItems.Item(0).SubItems(3).Text, PollView.SelectedItems.Item(0).SubItems(3).Text))
                End If
            Else
                If Not m_frmMag Is Nothing Then
                    m_frmMag.Close()
                    m_frmMag = Nothing
                End If
            End If
        End If
    End Sub

    Private Sub PollView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PollView.SelectedIndexChanged
        ' The Try covers selection changes that leave nothing selected, where SelectedItems(0)
        ' would throw.
        Try
            If Not m_frmMag Is Nothing Then
                m_frmMag.AddNewItem(New NewPollItem(PollView.SelectedItems.Item(0).Text, _
                    PollView.SelectedItems.Item(0).SubItems(1).Text, PollView.SelectedItems.Item(0).SubItems(2).Text, _
                    PollView.SelectedItems.Item(0).SubItems(3).Text, PollView.SelectedItems.Item(0).SubItems(3).Text))
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSkipVerification_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSkipVerification.Click
        ' Marks the hardware as found and signals the waiting loop to move on, so verification
        ' ends without a device reply.
        m_bFoundHardware = True
        m_bMoveOn = True
    End Sub
End Class
