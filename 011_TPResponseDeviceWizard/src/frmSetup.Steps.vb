' Runs a five-page setup wizard for response devices. DisplayWizard stacks the five step panels at
' the form origin and shows the first page. It then fills the device-type checklist from saved
' settings and opens the form modally. ChangeStep moves one page at a time: it checks the current
' page's requirements, hides its panel, then runs the entry work of the next page. Form-level
' fields such as m_iCurStep, m_bLimitSteps, m_bOnHold and m_iGoodPorts carry progress between
' pages, and SetFormText supplies the localized captions.
Imports System.Net.Sockets
Imports System.Threading
Imports Microsoft.Win32
Imports System.Math
Imports ResponsiveInnovations
Imports TPResponseDeviceWizard.TPRDWOther

Partial Friend Class frmSetup
    Inherits System.Windows.Forms.Form



#Region "Member Variables"


#End Region

#Region "Re-Locate Control Text"
    ''' <summary>
    ''' Sets every caption and tooltip from DISPLAYTEXT keys; the trailing comments name the wizard
    ''' page whose controls follow.
    ''' </summary>
    Private Sub SetFormText()
        btnSkipVerification.Text = DISPLAYTEXT("Setup-SkipVer")
        btnRestart.Text = DISPLAYTEXT("Setup-RestartWiz")
        ToolTip1.SetToolTip(btnRestart, DISPLAYTEXT("Setup-TTipRestartWiz"))
        btnRunTest.Text = DISPLAYTEXT("Setup-RunPollTest")
        ToolTip1.SetToolTip(btnRunTest, DISPLAYTEXT("Setup-TTipRunPollTest"))
        btnChangeRange.Text = DISPLAYTEXT("Setup-ChangeRange")
        ToolTip1.SetToolTip(btnChangeRange, DISPLAYTEXT("Setup-TTipChangeRange"))
        ' The summary caption appends a literal 5, while step 3 builds its capacity caption from
        ' GetLicenseCapacity.
        lblCapSummary.Text = DISPLAYTEXT("Setup-LicCap") & " 5"
        label1.Text = DISPLAYTEXT("Setup-RDConfigSummary")
        ToolTip1.SetToolTip(SumView, DISPLAYTEXT("Setup-TTipRefresh"))
        ColumnHeader9.Text = DISPLAYTEXT("Setup-RespDev")     ' Summary 
        ColumnHeader10.Text = DISPLAYTEXT("FieldLoc")
        ColumnHeader11.Text = DISPLAYTEXT("Setup-DevRange")
        ColumnHeader12.Text = DISPLAYTEXT("Setup-Channel")
        lblSearchCOM.Text = DISPLAYTEXT("Setup-COMSearch") ' Port Search
        Label2.Text = DISPLAYTEXT("Setup-Loading")
        chkSerial.Text = DISPLAYTEXT("Setup-ChkSerial")
        optSmall.Text = DISPLAYTEXT("Setup-SmallIco")
        optLarge.Text = DISPLAYTEXT("Setup-LargeIco")
        ColumnHeader6.Text = DISPLAYTEXT("Setup-RespDev") ' Identify Hardware

        Label5.Text = DISPLAYTEXT("Setup-SelectDevs")
        Label16.Text = DISPLAYTEXT("Setup-RefreshCOMList")
        btnRefreshConfig.Text = DISPLAYTEXT("Setup-Refresh")
        Label11.Text = DISPLAYTEXT("Setup-lblvPadPort")

        btnvPadPort.Text = DISPLAYTEXT("Setup-Change")
        ToolTip1.SetToolTip(btnvPadPort, DISPLAYTEXT("Setup-TTipChangePort"))
        Label3.Text = DISPLAYTEXT("Setup-CurVPPort")
        ToolTip1.SetToolTip(lblvPadPort, DISPLAYTEXT("Setup-TTipChangePort"))
        lblNoPorts.Text = DISPLAYTEXT("Setup-NoCOMFnd")
        ToolTip1.SetToolTip(PortView, DISPLAYTEXT("Setup-TTipClickRefresh"))
        ColumnHeader7.Text = DISPLAYTEXT("FieldLoc") ' Port Search
        ColumnHeader8.Text = DISPLAYTEXT("Setup-Status")
        Label8.Text = DISPLAYTEXT("Setup-ChkPorts")
        lblStatus.Text = DISPLAYTEXT("Setup-Searching")
        Label14.Text = DISPLAYTEXT("Setup-PortNum")
        Label13.Text = DISPLAYTEXT("Setup-IPAdd")
        Label12.Text = DISPLAYTEXT("Setup-FriendName")

        Label10.Text = DISPLAYTEXT("Setup-SearchForRespDevs")
        btnAgain.Text = DISPLAYTEXT("Setup-SearchAgain")
        btnMoveOn.Text = DISPLAYTEXT("Setup-NotFnd")
        lblChannels.Text = DISPLAYTEXT("Setup-Channel")
        Label9.Text = DISPLAYTEXT("Setup-ProgFixed")
        Label15.Text = DISPLAYTEXT("Setup-EndDevNum")
        ToolTip1.SetToolTip(UseView, DISPLAYTEXT("Setup-RefreshCapacity"))

        ColumnHeader1.Text = DISPLAYTEXT("Setup-RespDev") ' KeyPad Numbers
        ColumnHeader2.Text = DISPLAYTEXT("FieldLoc")
        Label4.Text = DISPLAYTEXT("Setup-StartDevNum")
        lblCapacity.Text = DISPLAYTEXT("Setup-CurLicCap")

        Label17.Text = DISPLAYTEXT("Setup-SetKeypadRange")
        chkGroupLocs.Text = DISPLAYTEXT("Setup-GrpLocs")
        ToolTip1.SetToolTip(chkGroupLocs, DISPLAYTEXT("Setup-TTipGrpLocs"))
        chkMag.Text = DISPLAYTEXT("Setup-Magnify")
        btnTest.Text = DISPLAYTEXT("Setup-StartTest")

        ColumnHeader3.Text = DISPLAYTEXT("FieldDevnum") ' Verify Poll Addresses
        ColumnHeader13.Text = DISPLAYTEXT("FieldDevID")
        ColumnHeader4.Text = DISPLAYTEXT("FieldLoc")
        ColumnHeader5.Text = DISPLAYTEXT("Setup-Response")
        Label20.Text = DISPLAYTEXT("Setup-StartStopPollTest")

        mnuProgrammable.Text = DISPLAYTEXT("ProgID")
        mnuFixed.Text = DISPLAYTEXT("FixedID")

        btnNext.Text = DISPLAYTEXT("Next")
        btnBack.Text = DISPLAYTEXT("Back")
        btnCancel.Text = DISPLAYTEXT("Cancel")

        ' The window title joins a fixed prefix to the localized wizard name.
        Me.Text = "DraleZa - " & DISPLAYTEXT("Setup-RDWiz")
    End Sub


#End Region

#Region "Form Display"


    Public Sub DisplayWizard()

        Dim I As Integer
        ' Exactly five panels, indices 0 to 4, matching the bounds ChangeStep enforces; all are
        ' stacked at the same origin and hidden so only the current one shows.
        For I = 0 To 4
            picStep(I).Top = 0
            picStep(I).Left = 0
            picStep(I).Visible = False
        Next I

        m_iCurStep = 0
        ' With m_bLimitSteps cleared, ChangeStep leaves Back enabled when moving among steps 2 to
        ' 4.
        m_bLimitSteps = False

        btnNext.Text = DISPLAYTEXT("Next")
        btnNext.Enabled = True
        ' Back is enabled even on page 0, but ChangeStep returns early for a backward move from
        ' step 0.
        btnBack.Enabled = True
        picStep(m_iCurStep).BringToFront()
        picStep(m_iCurStep).Visible = True

        BrandView.Items.Clear()
        ' Item order matters: the check states below are assigned by position, and ChangeStep
        ' tests items 0 and 1 by index. The second argument is the image index.
        BrandView.Items.Add("Turning vPad", 8)
        BrandView.Items.Add("ResponseCard " & DISPLAYTEXT("Setup-Prog") & " " & DISPLAYTEXT("Setup-or") & " " & DISPLAYTEXT("FixedID"), 6)
        BrandView.Items.Add("PRS " & DISPLAYTEXT("Setup-Prog") & " " & DISPLAYTEXT("Setup-or") & " " & DISPLAYTEXT("FixedID"), 5)
        BrandView.Items.Add("H-ITT High Speed " & DISPLAYTEXT("FixedID"), 7)
        BrandView.Items.Add("CPS Standard " & DISPLAYTEXT("Setup-or") & " " & DISPLAYTEXT("FixedID"), 2)
        BrandView.Items.Add("Reply Standard " & DISPLAYTEXT("Setup-or") & " UK/EU", 1)
        BrandView.Items.Add("Reply EZ", 4)
        BrandView.Items.Add("Reply DL", 3)

        BrandView.Items.Item(0).Checked = m_oSettings.CheckvPad
        BrandView.Items.Item(1).Checked = m_oSettings.CheckRC
        BrandView.Items.Item(2).Checked = m_oSettings.CheckPRS
        BrandView.Items.Item(3).Checked = m_oSettings.CheckHITT
        BrandView.Items.Item(4).Checked = m_oSettings.CheckCPS
        BrandView.Items.Item(5).Checked = m_oSettings.CheckReply
        BrandView.Items.Item(6).Checked = m_oSettings.CheckEZ
        BrandView.Items.Item(7).Checked = m_oSettings.CheckDL

        If m_oSettings.UseLargeIcons Then
            optLarge.Checked = True
        Else
            optSmall.Checked = True
        End If
        BrandView.Refresh()

        GetLicenseCapacity()
        CheckRanges()

        ' UBound is -1 for an empty array, so this guards the access to element 0; the summary is
        ' shown only when the first location is in use.
        If UBound(m_tLocInfo) >= 0 Then
            If m_tLocInfo(0).InUse Then
                ShowSummary()
            End If
        End If

        ' ShowDialog blocks until the form closes, so all setup above must be done first.
        Me.ShowDialog()

    End Sub

#End Region

#Region "Step Control"


    Public Sub ChangeStep(ByVal MoveNext As Boolean)

        ' Moves past either end are ignored silently.
        If (m_iCurStep = 4) And MoveNext Then Return
        If (m_iCurStep = 0) And Not (MoveNext) Then Return

        If m_iCurStep = 0 Then
            Dim Chcked As Boolean
            Dim I As Integer
            ' The loop does not stop early; one checked item is enough to set the flag, which
            ' starts as False.
            For I = 0 To BrandView.Items.Count - 1
                If BrandView.Items.Item(I).Checked Then
                    Chcked = True
                End If
            Next
            If Not (Chcked) Then
                MessageBox.Show(DISPLAYTEXT("Setup-MsgCheckADev"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            Else
                If MoveNext Then btnBack.Enabled = True
            End If
        End If

        ' If skip test, make sure user checks at least one box
        If (m_iCurStep = 1) And MoveNext Then
            ' VB's And does not short-circuit, so GetGoodPorts always runs and refreshes
            ' m_iGoodPorts. Leaving step 1 forward needs a checked port unless either of the first
            ' two device types is checked.
            If Not (GetGoodPorts()) And Not (BrandView.Items.Item(0).Checked) And Not (BrandView.Items.Item(1).Checked) Then
                MessageBox.Show(DISPLAYTEXT("Setup-MsgCheckAPort"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
        ElseIf (m_iCurStep = 1) And Not (MoveNext) Then
            ' Going back from step 1 lands on page 0, where Back has no use.
            btnBack.Enabled = False
        End If

        ' If no devices detected, don't let user go any further (unless skip verification)
        If (m_iCurStep = 2) And (MoveNext) Then
            ' Step 2 cannot be left forward until at least one location has been detected; in
            ' limited mode Back is then disabled on step 3.
            If m_iLocationCnt = 0 Then
                MessageBox.Show(DISPLAYTEXT("Setup-MsgNoDevDetected"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf m_bLimitSteps Then
                btnBack.Enabled = False
            End If
        End If

        If m_iCurStep = 3 And MoveNext Then
            ' Pending keypad number changes are applied before the poll-test page opens.
            If m_bAdjust Then AdjustKeypadNumbers()
            If m_bLimitSteps Then btnBack.Enabled = True
        End If

        If (m_iCurStep = 4) And (Not (MoveNext) And m_bLimitSteps) Then
            btnBack.Enabled = False
        End If

        ' m_bOnHold stays True for the whole transition and is cleared at the end. The column-sort
        ' state is reset so the next page's lists start from zero.
        m_bOnHold = True
        btnNext.Cursor = Cursors.WaitCursor
        btnBack.Cursor = Cursors.WaitCursor
        Cursor.Current = Cursors.WaitCursor
        m_iLastColClicked = 0
        m_iSortOrder = 0

        picStep(m_iCurStep).Visible = False
        ' Lets the hidden panel repaint before the next page's entry work, which may take a while.
        Application.DoEvents()

        If MoveNext Then
            m_iCurStep = m_iCurStep + 1
        Else
            m_iCurStep = m_iCurStep - 1
        End If
        ' Landing on any page below 4 sets m_bInitOnFinish.
        If m_iCurStep < 4 Then m_bInitOnFinish = True

        btnNext.Text = DISPLAYTEXT("Next")
        Select Case m_iCurStep
            Case 0
            Case 1   'Port Selection
                SearchAnimation(False)
                ' A port search starts only when the list is empty and serial search is checked,
                ' so returning to this page keeps earlier results.
                If PortView.Items.Count = 0 And chkSerial.Checked = True Then SearchPorts()
            Case 2
                ' The panel is shown before IdentifyHardware runs so the page is visible during
                ' the search. When btnAgain is visible, a search has already finished and is not
                ' repeated.
                picStep(2).BringToFront()
                picStep(2).Visible = True
                If Not btnAgain.Visible Then
                    IdentifyHardware()
                End If
            Case 3
                SearchAnimation(False)
                lblCapacity.Text = DISPLAYTEXT("Setup-CurLicCap") & " " & CStr(GetLicenseCapacity())
                ' The Tag chooses the FillUseView argument: "1" passes True and "2" passes False;
                ' any other value leaves the list unchanged.
                If UseView.Tag = "1" Then
                    FillUseView(True)
                ElseIf UseView.Tag = "2" Then
                    FillUseView(False)
                End If
                ' A caption other than the start text means a poll test is running. Polling and
                ' the item timer are stopped, and any magnifier window is closed and released.
                If btnTest.Text <> DISPLAYTEXT("Setup-StartTest") Then
                    EndPolling()
                    tmrNewPollItem.Stop()
                    btnTest.Text = DISPLAYTEXT("Setup-StartTest")
                    If Not m_frmMag Is Nothing Then
                        m_frmMag.Close()
                        m_frmMag = Nothing
                    End If


                End If

            Case 4   'Verify responsedevice buttons (stop poll test)
                ' Entering the last page clears earlier poll results and turns Next into Finish;
                ' the guard at the top blocks any further forward move.
                PollView.Items.Clear()
                btnNext.Text = DISPLAYTEXT("Finish")


        End Select
        btnNext.Cursor = Cursors.Hand
        btnBack.Cursor = Cursors.Hand
        Cursor.Current = Cursors.Default
        picStep(m_iCurStep).BringToFront()
        picStep(m_iCurStep).Visible = True
        Application.DoEvents()
        m_bOnHold = False

    End Sub
    ''' <summary>
    ''' Stores the Tag value of every checked port in m_iGoodPorts and returns True.
    ''' Returns False when no port is checked.
    ''' </summary>
    Private Function GetGoodPorts() As Boolean
        Dim J As Integer
        Dim iGoodPortCount As Integer
        For J = 0 To PortView.Items.Count - 1
            If PortView.Items.Item(J).Checked Then
                ' The array grows by one per checked port. If no port is checked, m_iGoodPorts
                ' keeps its previous contents and only the return value shows the empty case.
                ReDim Preserve m_iGoodPorts(iGoodPortCount)
                ' Val turns the Tag into a number, so a non-numeric tag becomes 0; for example,
                ' checked ports tagged "3" and "7" give {3, 7}.
                m_iGoodPorts(iGoodPortCount) = CInt(Val(PortView.Items.Item(J).Tag))
                iGoodPortCount = iGoodPortCount + 1
            End If
        Next
        Return iGoodPortCount > 0
    End Function

    Private Sub frmSetup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Only Escape is handled, and it just sets m_bMoveOn; all other keys pass through
        ' unchanged.
        If e.KeyCode = Keys.Escape Then m_bMoveOn = True
    End Sub

#End Region

End Class
