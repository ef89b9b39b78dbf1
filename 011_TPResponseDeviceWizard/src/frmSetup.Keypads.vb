' Sets up and runs response polling for the setup form's keypad locations, then turns raw keypad
' and vPad input into keypad numbers and buttons. InitializePolling calls ClearObjects, which
' closes extra serial ports and resets the vPad listener state. It then applies the license's
' device restriction, opens a serial port for each location that needs one, builds each location's
' hash list and starts the vPad listener if a vPad location is in use. vPad packets are queued by
' the OnDataIn handler and parsed later on the tmrUpdate tick. AdjustKeypadNumbers validates the
' start, end and channel text boxes against capacity before writing them back to m_tLocInfo.
Imports ResponsiveInnovations
Imports PRS

Partial Friend Class frmSetup
    Inherits System.Windows.Forms.Form

#Region " Vars "
    '5.1.09
#End Region

#Region " Polling Functions "
    ''' <summary>
    ''' Must run after m_tLocInfo is filled; it sets m_bInitialized only at the end, once ports,
    ''' hash lists and the listener are ready.
    ''' </summary>
    Public Sub InitializePolling()
        Dim bNeedCOMPorts As Boolean = False
        ' ClearObjects resets m_iSCOMs to 0 and m_ivPadLocationIndex to -1, so the port count and
        ' vPad lookup below start fresh.
        ClearObjects()
        ReDim m_sLocIndex(UBound(m_tLocInfo))
        m_oDeviceHash.Clear()
        m_oUnlicensedDevices.Clear()

        'CHECK MAX ALLOWED DEVCIES AND DEVICE RESTRICTION
        Dim sDeviceRestriction As String = m_oLicenseObj.DeviceRestriction
        ' Only restriction "B" changes anything; for any other value the loop exits at the first
        ' in-use location, so no location is disabled.
        For i As Integer = 0 To UBound(m_tLocInfo)
            If m_tLocInfo(i).InUse Then
                Select Case sDeviceRestriction
                    Case "B"   'only USB and renter location allowed
                        ' Any in-use location that is neither the vPad type nor a type containing
                        ' "ResponseCard" is switched off before the setup loop sees it.
                        If m_tLocInfo(i).Type <> "Turning vPad" AndAlso m_tLocInfo(i).Type.IndexOf("ResponseCard") = -1 Then
                            m_tLocInfo(i).InUse = False
                        End If
                    Case Else
                        Exit For
                End Select
            End If
        Next
        For iVal As Integer = 0 To UBound(m_tLocInfo)
            'Loop through array of locations
            If m_tLocInfo(iVal).InUse Then
                m_sLocIndex(iVal) = m_tLocInfo(iVal).Location
                m_tLocInfo(iVal).SBuffer = ""
                ' Only the last in-use vPad location is kept in m_ivPadLocationIndex; the "Reply
                ' IQ" type needs neither USB enumeration nor a serial port here.
                Select Case m_tLocInfo(iVal).Type
                    Case "Turning vPad"
                        m_ivPadLocationIndex = iVal
                    Case "Reply IQ"
                    Case "ResponseCard", _
                         "ResponseCard " & Language.DISPLAYTEXT("FixedID").ToString(), _
                         "ResponseCard " & Language.DISPLAYTEXT("ProgID").ToString()
                        If m_tLocInfo(iVal).Location.Substring(0, 3) = "USB" Then
                            ' USB devices are enumerated once, on the first USB location, when
                            ' RIAPI reports no devices yet.
                            If RIAPI.Count = 0 Then RIAPI.Enumerate()
                        Else
                            bNeedCOMPorts = True
                        End If
                    Case Else
                        bNeedCOMPorts = True
                End Select

                ' bNeedCOMPorts is reset after use, so each location that needs a serial port gets
                ' its own port.
                If bNeedCOMPorts Then
                    'Add one to number of Ports then Dim next
                    'element of Buttons array to count properly
                    m_iSCOMs += 1
                    ' SCOM(0) is reused as it stands; only the second and later ports grow the
                    ' array and get a new MyComm with the receive handler attached. For example,
                    ' three serial locations give m_iSCOMs = 3 and ports 0 to 2.
                    If m_iSCOMs > 1 Then
                        ReDim Preserve SCOM(m_iSCOMs - 1)
                        SCOM(m_iSCOMs - 1) = New MyComm(m_iSCOMs - 1)
                        AddHandler SCOM(m_iSCOMs - 1).DataReceived, AddressOf SCOM_Receive
                    End If
                    'Call function to set property's for Buttons
                    'Pass control name, port # (beginning at 0)
                    'and Port Setting
                    If SCOM(m_iSCOMs - 1).PortOpen Then SCOM(m_iSCOMs - 1).PortOpen = False
                    ' The port index passed here starts at 0, matching the SCOM array slot just
                    ' prepared.
                    SetCOMSettings(m_iSCOMs - 1, m_tLocInfo(iVal).Type, m_tLocInfo(iVal).Location)

                    bNeedCOMPorts = False
                End If
                ' Each in-use location gets a new hash list limited to its StartNum to EndNum key
                ' range.
                m_tLocInfo(iVal).HashList = New TTHashList
                m_tLocInfo(iVal).HashList.FromList = False
                m_tLocInfo(iVal).HashList.Location = m_tLocInfo(iVal).Location
                m_tLocInfo(iVal).HashList.StartKey = m_tLocInfo(iVal).StartNum
                m_tLocInfo(iVal).HashList.EndKey = m_tLocInfo(iVal).EndNum
            Else    'CHANNEL NOT IN USE
                ' An empty entry in m_sLocIndex marks an unused location, so location lookups skip
                ' it.
                m_sLocIndex(iVal) = ""
            End If
        Next

        '5.3.7
        SetGroupLocationRange(True)
        'Create listening socket for Turning vPad.
        If m_ivPadLocationIndex > -1 Then
            Call StartListening()
        End If

        m_bInitialized = True
    End Sub

    ''' <summary>
    ''' -1 means no vPad location exists; InitializePolling relies on this before it scans for one.
    ''' </summary>
    Public Sub ResetvPadVariables()
        'Reset all  (may need some timing options added in to make sure Pads are reset?)
        m_iNumCons = 0
        m_iConnectionsAllocated = 0
        m_ivPadLocationIndex = -1
        m_ovPads.Clear()
    End Sub

    ''' <summary>
    ''' Ports from index 1 up are closed, unhooked and released; SCOM(0) stays allocated for reuse
    ''' by InitializePolling.
    ''' </summary>
    Public Sub ClearObjects()
        Dim u As Long
        For u = 1 To m_iSCOMs - 1
            If SCOM(u).PortOpen Then SCOM(u).PortOpen = False
            RemoveHandler SCOM(u).DataReceived, AddressOf SCOM_Receive
            SCOM(u) = Nothing
        Next
        m_iSCOMs = 0

        ' The listener is stopped before Shutdown, and the vPad counters and pad list are cleared
        ' afterwards.
        If vPadHost.Listening Then StopListening()
        vPadHost.Shutdown()
        ResetvPadVariables()
    End Sub

    Public Sub AddPollItem(ByVal UnitID As Int64, ByVal DevID As String, ByVal Location As String, ByVal TIcon As String, ByVal Response As String)
        ' The NewPollItem constructor takes Response before TIcon. A second, separate item goes to
        ' the magnifier form only while chkMag is checked.
        m_aNewPollItems.Add(New NewPollItem(UnitID, DevID, Location, Response, TIcon))
        If chkMag.Checked Then m_frmMag.AddNewItem(New NewPollItem(UnitID, DevID, Location, Response, TIcon))
    End Sub

    ''' <summary>
    ''' With Fixed set, the ID gets a trailing "F" if it lacks one before decoding. The decoded text
    ''' is split on commas into keypad number, button and confidence. An exception, such as
    ''' non-numeric parts failing the implicit conversion, or a result of all zeros returns False.
    ''' </summary>
    Private Function GetPRSKeypadInfo(ByVal ID As String, ByRef NewByte() As Byte, ByRef KeyNum As Long, ByRef Button As Integer, ByRef Conf As Integer, Optional ByVal Fixed As Boolean = False) As Boolean
        Dim decode As String
        Dim tmpID As String = ID
        Try
            If Fixed AndAlso tmpID.Substring(tmpID.Length - 1) <> "F" Then tmpID &= "F"
            decode = oPRSW.sDecode(tmpID, NewByte)
            Dim X() As String = Split(decode, ",")
            If UBound(X) = 2 Then
                KeyNum = X(0)
                Button = X(1)
                Conf = X(2)
                If KeyNum = 0 And Button = 0 And Conf = 0 Then Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    'Function to get Keynum and keypad button from the EI protocol format
    Private Function GetEIKeypadInfo(ByVal NewStream As String, ByRef KeyNum As Long, ByRef Button As Integer) As Boolean
        Try
            Dim iKeynum As Integer
            Dim RowNum As String
            Dim ICol As Integer
            Dim ColNum As Integer
            ' Character 3 is a hex row digit and character 4 a hex column digit. For example
            ' "xx2503": row 2, column 5 is in the list, so ColNum is 14; (16-2)*16 = 224, and
            ' 224-16+(14-5) gives keypad 217, while "03" gives button 1.
            RowNum = Mid(NewStream, 3, 1)
            ICol = CInt("&H" & Mid(NewStream, 4, 1))
            If InStr(",0,1,4,5,8,9,12,13,", "," & ICol & ",") Then
                ColNum = 14
            Else
                ColNum = 18
            End If
            iKeynum = (16 - CInt("&H" & RowNum)) * 16
            KeyNum = iKeynum - 16 + (ColNum - ICol)
            ' Codes outside 00 to 07 leave Button unchanged, and the function still returns True.
            Select Case Mid(NewStream, 5, 2)
                Case "03"
                    Button = 1
                Case "02"
                    Button = 2
                Case "01"
                    Button = 3
                Case "00"
                    Button = 4
                Case "07"
                    Button = 5
                Case "06"
                    Button = 6
                Case "05"
                    Button = 7
                Case "04"
                    Button = 8
            End Select
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same code-to-button table as GetEIKeypadInfo but on a number. Any other value
    ''' becomes -1 and the function still returns True.
    ''' </summary>
    Private Function GetEIFixedButton(ByRef Button As Integer) As Boolean
        'CONVERT EI 1F-4F BUTTON ID TO 1-8
        Try
            Select Case Button
                Case 3
                    Button = 1
                Case 2
                    Button = 2
                Case 1
                    Button = 3
                Case 0
                    Button = 4
                Case 7
                    Button = 5
                Case 6
                    Button = 6
                Case 5
                    Button = 7
                Case 4
                    Button = 8
                Case Else
                    Button = -1
            End Select
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Handles both range boxes. m_bSkipChange suppresses it entirely, and m_bForce keeps edits
    ''' made by AdjustKeypadNumbers from flagging a pending adjustment.
    ''' </summary>
    Private Sub txtStartKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStartKey.TextChanged, txtEndKey.TextChanged
        If m_bSkipChange Then Exit Sub
        If Not m_bForce Then
            m_bAdjust = True 'All change events will set m_bAdjust = True
        End If
        Try
            ' The tag records which location the boxes belong to. With nothing selected, indexing
            ' SelectedItems throws and the tag falls back to "0".
            txtStartKey.Tag = UseView.SelectedItems(0).Tag
        Catch ex As Exception
            txtStartKey.Tag = "0"
        End Try
    End Sub
    'Set all devices to default settings
    Private Sub DefaultKeypadNumbers()
        ' Location 0 gets 1 to the capacity, capped at 250; others get 0 to 0. For example a
        ' capacity of 300 gives 1 to 250 and a 250-slot Responses array.
        If m_iLocationCnt = 0 Then Exit Sub
        For i As Integer = 0 To UBound(m_tLocInfo)
            If m_tLocInfo(i).InUse Then
                If i = 0 Then  'first one is for group
                    m_tLocInfo(i).StartNum = 1
                    m_tLocInfo(i).EndNum = IIf(m_iCurCap > 250, 250, m_iCurCap)
                Else
                    m_tLocInfo(i).StartNum = 0
                    m_tLocInfo(i).EndNum = 0
                End If
            End If
            ' This resize is outside the InUse check, so unused locations also get a Responses
            ' array sized from their current range.
            ReDim m_tLocInfo(i).Responses(m_tLocInfo(i).EndNum - m_tLocInfo(i).StartNum)   'default all to zero
        Next
        SetGroupLocationRange(False)
    End Sub
    'Clear All Data in ILocInfo()
    Private Sub ClearData()
        If m_iLocationCnt = 0 Then Exit Sub
        For i As Integer = 0 To UBound(m_tLocInfo)
            If m_tLocInfo(i).InUse Then
                ' Responses is sized EndNum-StartNum+1 and zero-filled, so a 1 to 30 range gets 30
                ' slots.
                ReDim m_tLocInfo(i).Responses(m_tLocInfo(i).EndNum - m_tLocInfo(i).StartNum)  'default all to zero
                m_tLocInfo(i).SBuffer = ""
                m_tLocInfo(i).BBuffer = New Byte() {0}
            End If
        Next
        ' The combined group location is reset the same way, using its own range.
        ReDim m_tGroupLocInfo.Responses(m_tGroupLocInfo.EndNum - m_tGroupLocInfo.StartNum)  'default all to zero
        m_tGroupLocInfo.SBuffer = ""
        m_tGroupLocInfo.BBuffer = New Byte() {0}
    End Sub
    'Fix Kepppad starting and ending numbers if overlapping
    Private Sub AdjustKeypadNumbers()
        'OVERIDE RANGE
        m_bForce = True
        ' m_bForce stays True until the end, so writing the text boxes back below does not mark
        ' another adjustment.
        m_bAdjust = False

        'Compare values
        Dim iLocIndex As Integer = Val(txtStartKey.Tag)
        Dim bRngOK As Boolean = True

        'Get total response currently being used
        Dim iCnt As Long
        ' Sums the sizes of every other in-use range with both ends above zero, to check the
        ' edited range against the remaining capacity.
        For i As Integer = 0 To UBound(m_tLocInfo)
            If m_tLocInfo(i).InUse And Not i = iLocIndex Then
                If m_tLocInfo(i).EndNum > 0 And m_tLocInfo(i).StartNum > 0 Then
                    'account for changed start and end numbers
                    iCnt += m_tLocInfo(i).EndNum - m_tLocInfo(i).StartNum + 1
                End If
            End If
        Next
        If Not (IsNumeric(txtStartKey.Text) And IsNumeric(txtEndKey.Text)) Then
            MessageBox.Show(Language.DISPLAYTEXT("Setup-MsgDevWithinCap"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
            bRngOK = False
        End If

        'Check to make sure start key value is less then end key
        If Val(txtStartKey.Text) > Val(txtEndKey.Text) And bRngOK Then
            MessageBox.Show(Language.DISPLAYTEXT("Setup-MsgEndDev"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
            bRngOK = False
        End If

        If Val(txtEndKey.Text) > 0 And Val(txtStartKey.Text) > 0 Then
            'KEY VALUES GREATER THEN CAPACITY
            If Val(txtEndKey.Text) - Val(txtStartKey.Text) + 1 + iCnt > m_iCurCap And bRngOK Then
                MessageBox.Show(Language.DISPLAYTEXT("Setup-MsgTotDevRange"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bRngOK = False
            End If
        ElseIf Val(txtEndKey.Text) > 0 And bRngOK Then
            MessageBox.Show(Language.DISPLAYTEXT("Setup-MsgGreaterZero"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
            bRngOK = False
        End If

        ' Each check after the first shows its message only if no earlier one failed, so at most
        ' one range message appears.
        If (Val(txtStartKey.Text) > 9999 Or Val(txtEndKey.Text) > 9999) And bRngOK Then
            MessageBox.Show(Language.DISPLAYTEXT("Setup-MsgLess9999"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
            bRngOK = False
        End If

        If bRngOK Then
            _RangeChanged = True
            m_tLocInfo(iLocIndex).StartNum = Val(txtStartKey.Text)
            m_tLocInfo(iLocIndex).EndNum = Val(txtEndKey.Text)

            ' The hash list bounds and Responses size only change for a location that
            ' InitializePolling has already set up.
            If m_tLocInfo(iLocIndex).HashList IsNot Nothing Then
                m_tLocInfo(iLocIndex).HashList.StartKey = m_tLocInfo(iLocIndex).StartNum
                m_tLocInfo(iLocIndex).HashList.EndKey = m_tLocInfo(iLocIndex).EndNum
                ReDim m_tLocInfo(iLocIndex).Responses(m_tLocInfo(iLocIndex).EndNum - m_tLocInfo(iLocIndex).StartNum)
            End If
            SetGroupLocationRange(True)
        Else
            ' On any failure the boxes are restored from the stored range instead of keeping the
            ' rejected text.
            txtStartKey.Text = m_tLocInfo(iLocIndex).StartNum.ToString
            txtEndKey.Text = m_tLocInfo(iLocIndex).EndNum.ToString
        End If

        'CHANGE CHANNELS
        If txtChannel.Enabled Then
            Dim sTmp As String
            bRngOK = True
            If IsNumeric(txtChannel.Text) Then
                Dim iVal As Integer = Val(txtChannel.Text)
                ' m_iChannelMin and m_iChannelMax are inclusive bounds.
                If iVal < m_iChannelMin Or iVal > m_iChannelMax Then bRngOK = False
            Else
                bRngOK = False
            End If

            If bRngOK Then
                Dim iVal As Integer = Val(txtChannel.Text)
                If m_tLocInfo(iLocIndex).Channel <> iVal Then
                    m_tLocInfo(iLocIndex).Channel = iVal
                    Select Case m_tLocInfo(iLocIndex).Type
                        Case "ResponseCard", "ResponseCard " & Language.DISPLAYTEXT("FixedID").ToString(), "ResponseCard " & Language.DISPLAYTEXT("ProgID").ToString()
                            If RIAPI.Count > 0 Then
                                For i As Integer = 0 To RIAPI.Count - 1
                                    ' The new channel goes only to the USB device whose serial
                                    ' number matches the location text "USB[serial]".
                                    If m_tLocInfo(iLocIndex).Location = "USB[" & RIAPI.get_SerialNumber(i) & "]" Then
                                        ' Channels are sent as three digits: 5 becomes "005", 42
                                        ' becomes "042" and 150 stays "150".
                                        If iVal < 10 Then
                                            sTmp = "00" & iVal.ToString
                                        ElseIf iVal < 100 Then
                                            sTmp = "0" & iVal.ToString
                                        Else
                                            sTmp = iVal.ToString
                                        End If
                                        RIAPI.set_Channel(i, sTmp)
                                    End If
                                Next
                            End If
                    End Select
                End If
            Else
                txtChannel.Text = m_tLocInfo(iLocIndex).Channel.ToString
                MessageBox.Show(Language.DISPLAYTEXT("Setup-MsgValidChannel") & m_iChannelMin & " - " & m_iChannelMax & ".", "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

        m_bForce = False
    End Sub
    'Timer Event for the searching
    Private Sub tmrSearch_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSearch.Tick
        Dim iImage As Integer

        ' The tag holds the next image index as text and wraps after 8, cycling through images 0
        ' to 8.
        iImage = Val(imgSearch.Tag)
        imgSearch.Image = imgListSearch.Images(iImage)
        If imgSearch.Tag = "8" Then
            imgSearch.Tag = "0"
        Else
            imgSearch.Tag = CStr(Val(imgSearch.Tag) + 1)
        End If

        ' Lets the form repaint the animation while other work holds the message loop.
        Application.DoEvents()
    End Sub
#End Region

    Private Sub vPadHost_OnConnected(ByVal e As vPadHostAPI.ConnectedEventArgs) Handles vPadHost.OnConnected
        ' Pads are accepted up to the size of the vPad location's range, for example 30 for a
        ' range of 1 to 30, or without limit while searching.
        If vPadHost.ConnectionCount <= m_tLocInfo(m_ivPadLocationIndex).EndNum - m_tLocInfo(m_ivPadLocationIndex).StartNum + 1 Or m_bSearching Then
            'Create a data buffer for new pad
            If e.connectionId > m_iConnectionsAllocated Then m_iConnectionsAllocated = e.connectionId
            ReDim Preserve m_svPadBuffer(m_iConnectionsAllocated)
            'Accept the connection, send the mode
            vPadHost.Send(e.connectionId, System.Text.Encoding.UTF8.GetBytes("vp2ACCEPT_]"))
            If m_eMode <> vpPollMode.vpMulti Then
                vPadHost.Send(e.connectionId, System.Text.Encoding.UTF8.GetBytes("vp2SETMODE_|" & CInt(m_eMode) & "_]"))
            Else
                ' Multi mode also tells the pad how many responses each device may send.
                vPadHost.Send(e.connectionId, System.Text.Encoding.UTF8.GetBytes("vp2SETMODE_|" & CInt(m_eMode) & "_|" & m_lRespAllowedPerDevice.ToString() & "_]"))
            End If
        Else
            'Connection is not allowed. Reject it.
            vPadHost.Send(e.connectionId, System.Text.Encoding.UTF8.GetBytes("vp2REJECT_]"))
        End If
    End Sub

    Private Sub vPadHost_OnDisconnected(ByVal e As vPadHostAPI.DisconnectedEventArgs) Handles vPadHost.OnDisconnected
        m_ovPads.RemoveBySocket(e.connectionId)
    End Sub

    Private Sub vPadHost_OnError(ByVal e As vPadHostAPI.ErrorEventArgs) Handles vPadHost.OnError
        m_ovPads.RemoveBySocket(e.connectionId)
    End Sub

    Private Sub vPadHost_OnDataIn(ByVal e As vPadHostAPI.DataInEventArgs) Handles vPadHost.OnDataIn
        ' Packets are only queued here; tmrUpdate_Tick parses them later, in arrival order.
        m_aDataIn.Add(New vPadData(e.text, e.connectionId))
    End Sub

    Private Sub tmrUpdate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
        Dim oPadData As vPadData
        Try
            ' Drains the queue oldest first. Each packet is removed before it is parsed, so one
            ' that throws is not retried.
            While m_aDataIn.Count > 0
                'Pop a packet off the top of the Arraylist
                oPadData = CType(m_aDataIn(0), vPadData)
                m_aDataIn.RemoveAt(0)
                'Process the packet
                If m_ivPadLocationIndex = -1 Then Exit Sub
                If m_eMode = vpPollMode.vpText Then
                    m_tLocInfo(m_ivPadLocationIndex).RType = ResponseType.TextInput
                    m_tGroupLocInfo.RType = ResponseType.TextInput
                Else
                    m_tLocInfo(m_ivPadLocationIndex).RType = ResponseType.SingleDigit
                    m_tGroupLocInfo.RType = ResponseType.SingleDigit
                End If
                ' The group location takes on the vPad location's tag, type and response type so
                ' either target can parse the packet.
                m_tGroupLocInfo.Tag = m_tLocInfo(m_ivPadLocationIndex).Tag
                m_tGroupLocInfo.Type = m_tLocInfo(m_ivPadLocationIndex).Type
                'Send to parse data
                If m_oSettings.GroupLocations And Not (m_bSearching) Then
                    vPadReceive(m_tGroupLocInfo, oPadData)
                Else
                    vPadReceive(m_tLocInfo(m_ivPadLocationIndex), oPadData)
                End If
            End While
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    '5.3.7.1
    Public Function StripLeadingZero(ByVal sData As String) As String
        ' Removes every leading "0": "007" gives "7", while "000" and "" both give "".
        Dim i As Integer = 0
        Do While i < sData.Length AndAlso sData(i) = "0"
            i += 1
        Loop
        Return sData.Substring(i)
    End Function
End Class
