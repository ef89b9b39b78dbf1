' Wraps the setup form and its response device to run audience polling, collect keypad responses
' per location and keep device ID lists that may be checked against a licensing web service.
' Callers configure it through the constructor and SetEnterpriseManager, then open and close
' matching and polling through the form. Incoming keypad data arrives through the form's NewData
' event, is checked and stored in the location arrays, and is re-raised as this class's own
' events. Grouped-location mode swaps every per-location array walk for the single m_tGroupLocInfo
' record, so range, response and hash-list methods all branch on m_oSettings.GroupLocations.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ResponsiveInnovations
Imports System.Math
Public Class TPRespDeviceWiz
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can forward the form's NewCommand, NewData
    ''' and NewPresenterCommand events.
    ''' </summary>
    Private WithEvents m_oFrmKP As frmSetup
    ''' <summary>
    ''' Inclusive pad number range for one participant location, plus a participant count that
    ''' AdjustPartRange sums against the license capacity.
    ''' </summary>
    Structure PartLocStartEnd
        Dim StartNum, EndNum, Count As Integer
    End Structure
    ''' <summary>
    ''' Parallel arrays: PartLoc(i) holds the range for the location whose name is PartLocIndex(i),
    ''' and AdjustPartRange matches that name against in-use locations.
    ''' </summary>
    Structure PartLocRanges
        Dim PartLoc() As PartLocStartEnd
        Dim PartLocIndex() As String
    End Structure
    Public m_oPartLocRanges As PartLocRanges
    Public Event NewResponse(ByVal Location As String, ByVal DeviceNumber As Integer, ByVal RespData As String, ByVal DeviceID As String)
    Public Event NewQuestionComment(ByVal Location As String, ByVal DeviceNumber As Integer, ByVal Message As String, ByVal DeviceID As String)
    Public Event NewPresComment(ByVal Message As String)
    Public Event NewFlag(ByVal Location As String, ByVal DeviceNumber As Integer, ByVal RespData As String)
    Public Event NewCommand(ByVal NewCmd As String)
    Public Event NewPresenterCommand(ByVal NewCmd As Integer)

    Public Enum SlideTypes
        Standard = 0
        Textual = 1
        Moment2Moment = 2
        StandardZero = 3
    End Enum

    ''' <summary>
    ''' Reuses the existing setup form when there is one. RangeChanged and Cancelled are cleared
    ''' before the wizard shows, so they only describe the latest run.
    ''' </summary>
    Public Sub ShowSetup()
        If m_oFrmKP Is Nothing Then m_oFrmKP = New frmSetup(m_oRIDevice)
        _RangeChanged = False
        _Cancelled = False
        m_oFrmKP.DisplayWizard()
    End Sub
    Public ReadOnly Property RangeChanged() As Boolean
        Get
            Return _RangeChanged
        End Get
    End Property
    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return _Cancelled
        End Get
    End Property
    Public Sub SetRDPresenterID(ByVal DeviceID As String)
        m_sRDPresenterID = DeviceID
    End Sub
    ''' <summary>
    ''' Swapping the licensing service or class code also empties the unlicensed-device list,
    ''' because entries found under the old service no longer apply.
    ''' </summary>
    Public Sub SetEnterpriseManager(ByRef EnterpriseManager As LicenseManager.LMWebService, ByVal Connected As Boolean, ByVal ClassCode As String)
        m_oEnterpriseManager = EnterpriseManager
        m_bUseEntMgr = Connected
        m_sClass = ClassCode
        m_oUnlicensedDevices.Clear()
    End Sub
    ''' <summary>
    ''' Ordering matters here: the device must be stored before the ZaltaRo object and the setup
    ''' form are built, since both take m_oRIDevice.
    ''' </summary>
    Public Sub New(ByRef ResponseDevice As ResponsiveInnovations.RIDevice, ByRef EnterpriseManager As LicenseManager.LMWebService, ByVal Connected As Boolean, ByVal ClassCode As String, ByVal AllowFeedback As Boolean, ByVal RDPresID As String)
        m_ovPads.Initialize()
        m_oEnterpriseManager = EnterpriseManager
        m_bUseEntMgr = Connected
        m_sClass = ClassCode
        m_bAllowFeedback = AllowFeedback
        m_sRDPresenterID = RDPresID
        m_oRIDevice = ResponseDevice
        m_oLicenseObj = New ZaltaRo.ZaltaRo(m_oRIDevice)
        m_oSettings = New TPRDWSettings
        m_oFrmKP = New frmSetup(m_oRIDevice)
    End Sub

    ''' <summary>
    ''' Builds two parallel strings with the same layout: each in-use location becomes
    ''' "Location,Start,End," followed by one entry per pad ending in ";". Index 0 holds the
    ''' response values and index 1 holds each pad's TimeIn ticks. For example, a location "A" with
    ''' pads 1 to 3 where only pad 2 answered "4" gives "A,1,3,-;4;-;". Location blocks are joined
    ''' with a backslash.
    ''' </summary>
    Public Function GetResponses() As String()
        Dim i As Integer
        Dim lI As Integer
        Dim lRet(1) As String
        If m_oSettings.GroupLocations Then
            With m_tGroupLocInfo
                If .InUse Then
                    If i > 0 Then
                        lRet(0) = lRet(0) & "\"
                        lRet(1) = lRet(1) & "\"
                    End If
                    lRet(0) &= .Location & "," & CStr(.StartNum) & "," & CStr(.EndNum) & ","
                    lRet(1) &= .Location & "," & CStr(.StartNum) & "," & CStr(.EndNum) & ","
                    For lI = 0 To UBound(.Responses)
                        ' An empty slot and a bare ";" both become "-", so every slot stays one
                        ' ";"-ended field and the fields can be split back out in order.
                        If .Responses(lI).Value = "" Then
                            lRet(0) &= "-" & ";"
                        ElseIf .Responses(lI).Value = ";" Then
                            lRet(0) &= "-" & ";"
                        Else
                            lRet(0) &= .Responses(lI).Value & ";"
                        End If
                        lRet(1) &= .Responses(lI).TimeIn & ";"
                    Next
                End If
            End With
        Else
            For i = 0 To UBound(m_tLocInfo)
                With m_tLocInfo(i)
                    If .InUse Then
                        ' A backslash goes in front of every in-use location except index 0.
                        If i > 0 Then
                            lRet(0) = lRet(0) & "\"
                            lRet(1) = lRet(1) & "\"
                        End If
                        lRet(0) &= .Location & "," & CStr(.StartNum) & "," & CStr(.EndNum) & ","
                        lRet(1) &= .Location & "," & CStr(.StartNum) & "," & CStr(.EndNum) & ","
                        For lI = 0 To UBound(.Responses)
                            If .Responses(lI).Value = "" Then
                                lRet(0) &= "-" & ";"
                            ElseIf .Responses(lI).Value = ";" Then
                                lRet(0) &= "-" & ";"
                            Else
                                lRet(0) &= .Responses(lI).Value & ";"
                            End If
                            lRet(1) &= .Responses(lI).TimeIn & ";"
                        Next
                    End If
                End With
            Next
        End If
        Return lRet
    End Function
    ''' <summary>
    ''' Tallies numeric responses into five counters, one for each answer 1 to 5, then centres the
    ''' weighted mean on 3. For example, responses 1, 5 and 5 give sum 11 over count 3, which is
    ''' 3.67, and 3.67 minus 3 returns 0.67. With no numeric responses it returns 0.
    ''' </summary>
    Public Function GetMeanResponse() As Double
        Dim iLoc As Integer
        Dim aiResp(4) As Integer
        Dim iSum As Integer
        Dim iCount As Integer
        Dim i As Integer
        Dim lI As Integer
        If m_oSettings.GroupLocations Then
            If m_tGroupLocInfo.InUse Then
                For i = 0 To UBound(m_tGroupLocInfo.Responses)
                    If IsNumeric(m_tGroupLocInfo.Responses(i).Value) Then
                        ' Val of the response minus one picks the counter, so this relies on
                        ' numeric responses lying from 1 to 5, as Moment2Moment polling enforces
                        ' in StartPolling.
                        aiResp(Val(m_tGroupLocInfo.Responses(i).Value) - 1) += 1
                        iCount += 1
                    End If
                Next
            End If
        Else
            For iLoc = 0 To UBound(m_tLocInfo)
                With m_tLocInfo(iLoc)
                    If .InUse Then
                        For i = 0 To UBound(.Responses)
                            If IsNumeric(.Responses(i).Value) Then
                                aiResp(Val(.Responses(i).Value) - 1) += 1
                                iCount += 1
                            End If
                        Next
                    End If
                End With
            Next
        End If
        For lI = 1 To 5
            iSum += aiResp((lI - 1)) * lI
        Next
        If iCount > 0 Then
            Return Round((iSum / iCount) - 3, 2, MidpointRounding.AwayFromZero)
        Else
            Return 0
        End If
    End Function
    Public ReadOnly Property PollingOpen() As Boolean
        Get
            Return m_bPollingOpen
        End Get
    End Property
    Public ReadOnly Property MatchingOpen() As Boolean
        Get
            Return m_bMatchingOpen
        End Get
    End Property
    ''' <summary>
    ''' These three properties read the vPad host through the form and return an empty string if any
    ''' step of that throws.
    ''' </summary>
    Public ReadOnly Property LocalHostName() As String
        Get
            Try
                Return m_oFrmKP.vPadHost.LocalHost
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property
    Public ReadOnly Property LocalHostIP() As String
        Get
            Try
                Return GetLocalIP(m_oFrmKP.vPadHost.LocalHost)
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property
    Public ReadOnly Property LocalHostPort() As String
        Get
            Try
                Return CStr(m_oFrmKP.vPadHost.LocalPort)
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property
    Public Function GetRFCount() As Integer
        If Not m_oFrmKP Is Nothing Then
            Return m_oFrmKP.GetRFCount()
        End If
    End Function
    Public Function GetRFChannels() As String
        If Not m_oFrmKP Is Nothing Then
            Return m_oFrmKP.GetRFChannels()
        End If
        Return ""
    End Function
    Public Sub StartMatching()
        If Not m_oFrmKP Is Nothing Then
            m_oFrmKP.StartMatching()
        End If
    End Sub
    Public Sub EndMatching()
        If Not m_oFrmKP Is Nothing Then
            m_oFrmKP.EndMatching()
        End If
    End Sub
    ''' <summary>
    ''' Normalises the answer range and response limits into fields that m_oFrmKP_NewData later
    ''' checks each keypress against. A 0 for either bound picks the default (1 or 10). A low bound
    ''' above the high bound is pulled down to it, so Low 8 and High 5 become 5 to 5. The allowed
    ''' responses per device is clamped to 1 through 10.
    ''' </summary>
    Public Sub StartPolling(ByVal SlideType As SlideTypes, Optional ByVal RespAllowedPerDevice As Integer = 1, Optional ByVal AllowDupResps As Boolean = False, Optional ByVal LowAnswerNum As Integer = 1, Optional ByVal HighAnswerNum As Integer = 10)
        If Not m_oFrmKP Is Nothing Then
            If HighAnswerNum = 0 Then
                m_iHighAnswerNum = 10
            Else
                m_iHighAnswerNum = HighAnswerNum
            End If
            If LowAnswerNum = 0 Then
                m_iLowAnswerNum = 1
            Else
                m_iLowAnswerNum = LowAnswerNum
            End If
            If m_iLowAnswerNum > m_iHighAnswerNum Then
                m_iLowAnswerNum = m_iHighAnswerNum
            End If
            m_iResponseCount = 0
            m_lRespAllowedPerDevice = RespAllowedPerDevice
            m_bAllowDupResps = AllowDupResps
            If m_lRespAllowedPerDevice < 1 Then m_lRespAllowedPerDevice = 1
            If m_lRespAllowedPerDevice > 10 Then m_lRespAllowedPerDevice = 10
            ' Only a StandardZero slide is zero-based; every other slide type polls one-based.
            m_bZeroBased = False
            Select Case SlideType
                Case TPRespDeviceWiz.SlideTypes.Standard, TPRespDeviceWiz.SlideTypes.StandardZero
                    If SlideType = TPRespDeviceWiz.SlideTypes.StandardZero Then
                        m_bZeroBased = True
                    Else
                        m_bZeroBased = False
                    End If
                    ' More than one allowed response per device selects multi-answer mode. The
                    ' data handler then merges digits instead of replacing the slot.
                    m_eMode = IIf(m_lRespAllowedPerDevice > 1, vpPollMode.vpMulti, vpPollMode.vpSingle)
                Case TPRespDeviceWiz.SlideTypes.Textual
                    m_eMode = vpPollMode.vpText
                ' Moment-to-moment polling always uses answers 1 to 5 with one non-duplicate
                ' response, whatever the caller passed. GetMeanResponse depends on that 1 to 5
                ' range.
                Case TPRespDeviceWiz.SlideTypes.Moment2Moment
                    m_eMode = vpPollMode.vpMtoM
                    m_iLowAnswerNum = 1
                    m_iHighAnswerNum = 5
                    m_lRespAllowedPerDevice = 1
                    m_bAllowDupResps = False
            End Select
            ' Settings above are updated even while polling is already open, but the form is only
            ' told to start when polling is not yet open.
            If Not m_bPollingOpen Then m_oFrmKP.StartPolling()
        End If
    End Sub
    Public Sub EndPolling()
        If Not m_oFrmKP Is Nothing Then
            ' The end time is stamped in ticks before the form closes polling, so PollingEndTime
            ' and PollingStartTime (set by ResetPollingTime) can be subtracted to give a duration
            ' in 100-nanosecond units.
            _PollingEndTime = Now.Ticks
            m_oFrmKP.EndPolling()
        End If
    End Sub
    ''' <summary>
    ''' Each read queries the license capacity again and also caches it in m_iCurCap.
    ''' </summary>
    Public ReadOnly Property License() As Long
        Get
            m_iCurCap = GetLicenseCapacity()
            Return m_iCurCap
        End Get
    End Property
    Public ReadOnly Property TotalKeypads() As Long
        Get
            Return 0
        End Get
    End Property
    Public ReadOnly Property ResponseCount() As Integer
        Get
            Return m_iResponseCount
        End Get
    End Property
    Public Sub ResetPollingTime()
        _PollingStartTime = Now.Ticks
    End Sub
    Public WriteOnly Property AllowFeedback() As Boolean
        Set(ByVal value As Boolean)
            m_bAllowFeedback = value
        End Set
    End Property
    Public Structure ConfigSummary
        Dim Location As String
        Dim StartNum As Integer
        Dim EndNum As Integer
        Dim DeviceType As String
        Dim InUse As Boolean
    End Structure
    Public Sub ClearDeviceHash()
        m_oDeviceHash.Clear()
    End Sub
    ''' <summary>
    ''' In grouped mode a single entry describes the group, with DeviceType "NA". Otherwise the
    ''' array has one slot per location index, and slots for locations not in use keep default
    ''' values, so callers should check InUse.
    ''' </summary>
    Public ReadOnly Property ConfigurationSummary() As ConfigSummary()
        Get
            Dim iLoc As Integer
            Dim tRet() As ConfigSummary
            If m_oSettings.GroupLocations Then
                ReDim tRet(0)
                tRet(iLoc).InUse = m_tGroupLocInfo.InUse
                tRet(iLoc).DeviceType = "NA"
                tRet(iLoc).StartNum = m_tGroupLocInfo.StartNum
                tRet(iLoc).EndNum = m_tGroupLocInfo.EndNum
                tRet(iLoc).Location = m_tGroupLocInfo.Location
            Else
                ReDim tRet(UBound(m_tLocInfo))
                For iLoc = 0 To UBound(m_tLocInfo)
                    If m_tLocInfo(iLoc).InUse Then
                        tRet(iLoc).InUse = m_tLocInfo(iLoc).InUse
                        tRet(iLoc).DeviceType = m_tLocInfo(iLoc).Type
                        tRet(iLoc).StartNum = m_tLocInfo(iLoc).StartNum
                        tRet(iLoc).EndNum = m_tLocInfo(iLoc).EndNum
                        tRet(iLoc).Location = m_tLocInfo(iLoc).Location
                    End If
                Next
            End If
            Return tRet
        End Get
    End Property
    ''' <summary>
    ''' Returns the hash lists of in-use locations whose start and end numbers are both positive.
    ''' The array is sized up to the last such location's index, so its positions line up with
    ''' location indexes.
    ''' </summary>
    Public ReadOnly Property AutoParticipantInfo() As TTHashList()
        Get
            Dim iLoc As Integer = -1
            Dim tRet() As TTHashList
            If m_oSettings.GroupLocations Then
                If m_tGroupLocInfo.EndNum > 0 And m_tGroupLocInfo.StartNum > 0 And m_tGroupLocInfo.InUse Then
                    ReDim tRet(0)
                    tRet(0) = m_tGroupLocInfo.HashList
                End If
            Else
                For iLoc = 0 To UBound(m_tLocInfo)
                    If m_tLocInfo(iLoc).InUse AndAlso m_tLocInfo(iLoc).EndNum > 0 And m_tLocInfo(iLoc).StartNum > 0 Then
                        ReDim Preserve tRet(iLoc)
                        tRet(iLoc) = m_tLocInfo(iLoc).HashList
                    End If
                Next
            End If
            Return tRet
        End Get
    End Property
    Public ReadOnly Property PollingStartTime() As Long
        Get
            Return _PollingStartTime
        End Get
    End Property
    Public ReadOnly Property PollingEndTime() As Long
        Get
            Return _PollingEndTime
        End Get
    End Property
    ''' <summary>
    ''' Shutting down the vPad host drops every connection. Zeroing the allocation count and setting
    ''' Listening back on lets devices connect again. Nothing happens unless a vPad location index
    ''' is set.
    ''' </summary>
    Public Sub DisconnectVPads()
        If m_ivPadLocationIndex > -1 Then
            m_oFrmKP.vPadHost.Shutdown()
            m_iConnectionsAllocated = 0
            m_oFrmKP.vPadHost.Listening = True
        End If
    End Sub
    Public Structure DeviceIDList
        Dim Location As String
        Dim DeviceIDs As String
        Dim StartNum As Integer
        Dim EndNum As Integer
    End Structure
    ''' <summary>
    ''' Loads explicit device ID lists into the matching locations' hash lists and marks those lists
    ''' as list-driven. It returns False as soon as a non-empty ID turns up a second time in any
    ''' location, leaving the lists filled only up to that point. If no location matched, the hash
    ''' tables fall back to plain numeric ranges. When the enterprise manager is in use, the
    ''' collected IDs are also sent to it.
    ''' </summary>
    Public Function SetHashTableFromList(ByVal NewList() As DeviceIDList, Optional ByVal AutoList As Boolean = False) As Boolean
        Dim iLoc As Integer
        Dim iIdx As Integer
        Dim bChangeLoc As Boolean = False
        Dim iP As Integer
        Dim sDeviceIDs() As String
        Dim sDevId As String
        Dim sIDs() As String
        Dim sHashIDs As New ArrayList
        ' The group hash list is cleared up front. Each per-location list is cleared only when a
        ' matching entry is found below.
        m_tGroupLocInfo.HashList.ClearList()
        For iLoc = 0 To UBound(NewList)
            ' Entries whose ID string is only commas are skipped, and so is every entry when
            ' AutoList is set. Otherwise the last character is dropped, since it is treated as a
            ' trailing comma: "A1,0B2," becomes "A1,0B2" and splits into two IDs.
            If NewList(iLoc).DeviceIDs.Replace(",", "") <> "" And Not AutoList Then
                NewList(iLoc).DeviceIDs = NewList(iLoc).DeviceIDs.Remove(NewList(iLoc).DeviceIDs.Length - 1, 1)
                If m_oSettings.GroupLocations Then
                    If NewList(iLoc).Location = m_tGroupLocInfo.Location Then
                        bChangeLoc = True
                        m_tGroupLocInfo.HashList.StartKey = NewList(iLoc).StartNum
                        ' Without the licensing service the list's own end number is used. With
                        ' the service, the location's current end number is kept.
                        If Not m_bUseEntMgr Then
                            m_tGroupLocInfo.HashList.EndKey = NewList(iLoc).EndNum
                        Else
                            m_tGroupLocInfo.HashList.EndKey = m_tGroupLocInfo.EndNum
                        End If
                        m_tGroupLocInfo.HashList.FromList = True
                        sDeviceIDs = Split(NewList(iLoc).DeviceIDs, ",")
                        For iP = 0 To UBound(sDeviceIDs)
                            ' IDs are passed through LTrimZeros and upper-cased before they are
                            ' stored or compared, so the duplicate check sees the normalised form.
                            sDevId = UCase(LTrimZeros(sDeviceIDs(iP)))
                            m_tGroupLocInfo.HashList.AddValue(sDevId, "")
                            If sDevId <> "" And sHashIDs.Contains(sDevId) Then Return False
                            sHashIDs.Add(sDevId)
                        Next
                    End If
                Else
                    ' The location is found by name in m_sLocIndex. Names not found there are
                    ' ignored.
                    iIdx = Array.IndexOf(m_sLocIndex, NewList(iLoc).Location)
                    If iIdx > -1 Then
                        bChangeLoc = True
                        m_tLocInfo(iIdx).HashList.ClearList()
                        m_tLocInfo(iIdx).HashList.StartKey = NewList(iLoc).StartNum
                        If Not m_bUseEntMgr Then
                            m_tLocInfo(iIdx).HashList.EndKey = NewList(iLoc).EndNum
                        Else
                            m_tLocInfo(iIdx).HashList.EndKey = m_tLocInfo(iIdx).EndNum
                        End If
                        m_tLocInfo(iIdx).HashList.FromList = True
                        sDeviceIDs = Split(NewList(iLoc).DeviceIDs, ",")
                        For iP = 0 To UBound(sDeviceIDs)
                            sDevId = UCase(LTrimZeros(sDeviceIDs(iP)))
                            m_tLocInfo(iIdx).HashList.AddValue(sDevId, "")
                            If sDevId <> "" And sHashIDs.Contains(sDevId) Then Return False
                            sHashIDs.Add(sDevId)
                        Next
                    End If
                End If
            End If
        Next
        ' If nothing matched, every list goes back to range mode. If any location matched, all
        ' in-use lists and the group list are flagged as list-driven, including ones that got no
        ' entry.
        If Not bChangeLoc Then
            ResetHashTables()
        Else
            m_tGroupLocInfo.HashList.FromList = True
            For iLoc = 0 To UBound(m_tLocInfo)
                If m_tLocInfo(iLoc).InUse Then m_tLocInfo(iLoc).HashList.FromList = True
            Next
        End If
        ' A changed list, or an AutoList call, drops the current vPad connections so devices have
        ' to reconnect under the new lists.
        If bChangeLoc Or AutoList Then
            If m_ivPadLocationIndex > -1 Then
                m_oFrmKP.vPadHost.Shutdown()
                m_iConnectionsAllocated = 0
                m_oFrmKP.vPadHost.Listening = True
            End If
            If m_bUseEntMgr Then
                sIDs = DirectCast(sHashIDs.ToArray(GetType(String)), String())
                ' If the service rejects the send, VerifyDeviceIDs gives the IDs to record, and
                ' each one is added to the unlicensed list only once.
                If Not m_oEnterpriseManager.SendDeviceIDs(sIDs, m_sClass) Then
                    sDeviceIDs = m_oEnterpriseManager.VerifyDeviceIDs(sIDs)
                    For iLoc = 0 To UBound(sDeviceIDs)
                        If Not m_oUnlicensedDevices.Contains(sDeviceIDs(iLoc)) Then m_oUnlicensedDevices.Add(sDeviceIDs(iLoc))
                    Next
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds each in-use location's hash list, and the group list, from their own start and end
    ''' numbers with FromList off. It also empties the device hash.
    ''' </summary>
    Public Sub ResetHashTables()
        Dim iLoc As Integer
        For iLoc = 0 To UBound(m_tLocInfo)
            If m_tLocInfo(iLoc).InUse Then
                m_tLocInfo(iLoc).HashList.ClearList()
                m_tLocInfo(iLoc).HashList.StartKey = m_tLocInfo(iLoc).StartNum
                m_tLocInfo(iLoc).HashList.EndKey = m_tLocInfo(iLoc).EndNum
                m_tLocInfo(iLoc).HashList.Location = m_tLocInfo(iLoc).Location
                m_tLocInfo(iLoc).HashList.FromList = False
            End If
        Next
        m_tGroupLocInfo.HashList.ClearList()
        m_tGroupLocInfo.HashList.StartKey = m_tGroupLocInfo.StartNum
        m_tGroupLocInfo.HashList.EndKey = m_tGroupLocInfo.EndNum
        m_tGroupLocInfo.HashList.Location = m_tGroupLocInfo.Location
        m_tGroupLocInfo.HashList.FromList = False
        m_oDeviceHash.Clear()
    End Sub
    ''' <summary>
    ''' Hands out license capacity to in-use locations in index order. For example, with a license
    ''' of 30 and locations of 1 to 20 and 1 to 25, the first keeps all 20 and leaves 10. The second
    ''' is cut to 1 to 10, and any later location becomes 0 to 0. Each location's response array is
    ''' resized to fit its new range, which drops stored responses, and the form then sets up
    ''' polling again.
    ''' </summary>
    Public Sub AdjustCapacityChange()
        Dim iLoc As Integer
        Dim iLicense As Integer
        iLicense = Me.License
        For iLoc = 0 To UBound(m_tLocInfo)
            If m_tLocInfo(iLoc).InUse Then
                If m_tLocInfo(iLoc).EndNum - m_tLocInfo(iLoc).StartNum + 1 <= iLicense Then
                    iLicense = iLicense - (m_tLocInfo(iLoc).EndNum - m_tLocInfo(iLoc).StartNum + 1)
                Else
                    If iLicense > 0 Then
                        m_tLocInfo(iLoc).EndNum = m_tLocInfo(iLoc).StartNum + iLicense - 1
                        iLicense = 0
                    Else
                        m_tLocInfo(iLoc).StartNum = 0
                        m_tLocInfo(iLoc).EndNum = 0
                    End If
                End If
                ReDim m_tLocInfo(iLoc).Responses(m_tLocInfo(iLoc).EndNum - m_tLocInfo(iLoc).StartNum)
            End If
        Next
        If Not m_oFrmKP Is Nothing Then m_oFrmKP.InitializePolling()
    End Sub
    Public Function GetDeviceHash() As Hashtable
        Return m_oDeviceHash
    End Function

    Public Function GetUnlicensedDevices() As ArrayList
        Return m_oUnlicensedDevices
    End Function

    ''' <summary>
    ''' Passes the form's command string straight through to this class's listeners.
    ''' </summary>
    Private Sub m_oFrmKP_NewCommand(ByVal CmdString As String) Handles m_oFrmKP.NewCommand
        RaiseEvent NewCommand(CmdString)
    End Sub

    ''' <summary>
    ''' The message goes out through the form, and NewPresComment is raised with the same text so
    ''' local listeners see what was sent.
    ''' </summary>
    Public Sub SendTextMessage(ByVal Message As String, Optional ByVal DeviceID As String = "")
        m_oFrmKP.SendMessage(Message, DeviceID)
        RaiseEvent NewPresComment(Message)
    End Sub
    ''' <summary>
    ''' LocInfo is passed ByRef, so response slots written here change the caller's location record.
    ''' A pad's slot is at PadNum minus StartNum: pad 12 in a location starting at 10 writes slot 2.
    ''' Data is only kept when the pad is in range, non-zero and the response is non-empty. Nothing
    ''' is stored while searching.
    ''' </summary>
    Private Sub m_oFrmKP_NewData(ByRef LocInfo As LocationInfo, ByVal PadNum As Integer, ByVal DevId As String, ByVal Response As String) Handles m_oFrmKP.NewData
        m_bMoveOn = True
        m_bFoundHardware = True
        'Place response in proper slot if valid
        If PadNum >= LocInfo.StartNum And PadNum <= LocInfo.EndNum And PadNum <> 0 And Response <> "" Then
            ' While the setup form is visible, input goes to its poll list for display and is not
            ' recorded as a response.
            If m_oFrmKP.Visible And Not m_bSearching Then
                m_oFrmKP.AddPollItem(PadNum, DevId, LocInfo.Location, LocInfo.Tag, Response)
            ElseIf Not m_bSearching Then
                Dim iResp As Integer
                Select Case LocInfo.RType
                    Case ResponseType.SingleDigit
                        ' In single-answer mode a "0" key counts as 10 unless polling is
                        ' zero-based. Zero-based polling shifts the accepted range down one: low 1
                        ' and high 4 accept 0 to 3.
                        If m_lRespAllowedPerDevice < 2 Then
                            If Val(Response) = 0 And Not m_bZeroBased Then
                                iResp = 10
                            Else
                                iResp = Val(Response)
                            End If
                            If (Not m_bZeroBased And iResp >= m_iLowAnswerNum And iResp <= m_iHighAnswerNum) Or _
                            (m_bZeroBased And iResp >= m_iLowAnswerNum - 1 And iResp <= m_iHighAnswerNum - 1) Then
                                ' The response count only rises when an empty slot gets its first
                                ' valid answer. Changing an answer just overwrites the value and
                                ' timestamp.
                                If LocInfo.Responses(PadNum - LocInfo.StartNum).Value = "" Then m_iResponseCount += 1
                                LocInfo.Responses(PadNum - LocInfo.StartNum).Value = Response
                                LocInfo.Responses(PadNum - LocInfo.StartNum).TimeIn = Now.Ticks
                                RaiseEvent NewResponse(LocInfo.Location, PadNum, Response, DevId)
                            End If
                        Else
                            Dim iLen As Integer
                            Dim sTmp As String
                            Dim sReturnVal As String
                            ' In multi-answer mode the new keys are put in front of the stored
                            ' ones, and each digit is re-checked against the range. With
                            ' duplicates off, a digit already kept is skipped. For example, a new
                            ' "31" over a stored "3" gives "313", which becomes "31".
                            sTmp = Response & LocInfo.Responses(PadNum - LocInfo.StartNum).Value
                            For iLen = 1 To Len(sTmp)
                                If IsNumeric(Mid(sTmp, iLen, 1)) Then
                                    iResp = Val(Mid(sTmp, iLen, 1))
                                    If iResp = 0 And Not m_bZeroBased Then iResp = 10
                                    If (Not m_bZeroBased And iResp >= m_iLowAnswerNum And iResp <= m_iHighAnswerNum) Or _
                                    (m_bZeroBased And iResp >= m_iLowAnswerNum - 1 And iResp <= m_iHighAnswerNum - 1) Then
                                        If (InStr(sReturnVal, Mid(sTmp, iLen, 1)) = 0 And Not m_bAllowDupResps) Or m_bAllowDupResps Then
                                            sReturnVal &= Mid(sTmp, iLen, 1)
                                        End If
                                    End If
                                End If
                            Next
                            If sReturnVal <> "" Then
                                ' The merged answers are cut to the allowed count, keeping the
                                ' leftmost and newest digits.
                                If Len(sReturnVal) > m_lRespAllowedPerDevice Then sReturnVal = Left(sReturnVal, m_lRespAllowedPerDevice)
                                If LocInfo.Responses(PadNum - LocInfo.StartNum).Value = "" Then m_iResponseCount += 1
                                LocInfo.Responses(PadNum - LocInfo.StartNum).Value = sReturnVal
                                LocInfo.Responses(PadNum - LocInfo.StartNum).TimeIn = Now.Ticks
                                ' The raised event carries the raw keys just received, not the
                                ' merged value stored in the slot.
                                RaiseEvent NewResponse(LocInfo.Location, PadNum, Response, DevId)
                            End If
                        End If
                    Case ResponseType.TextInput
                        ' Commas, semicolons and slashes are swapped for the DEL values, so typed
                        ' text cannot break the ","- and ";"-separated layout that GetResponses
                        ' builds.
                        Response = Replace(Response, ",", DEL2)
                        Response = Replace(Response, ";", DEL1)
                        Response = Replace(Response, "/", DEL3)
                        ' The slot is checked before appending, so only the first accepted
                        ' keystroke into an empty slot is counted.
                        Dim bWasEmpty As Boolean = (LocInfo.Responses(PadNum - LocInfo.StartNum).Value = "")
                        ' "Turning vPad" locations append any text. Other devices only append
                        ' digits or a decimal point, so other keys still refresh the time and
                        ' raise the event but leave the value as it was.
                        If LocInfo.Type = "Turning vPad" Then
                            LocInfo.Responses(PadNum - LocInfo.StartNum).Value &= Response
                        Else
                            If IsNumeric(Response) OrElse Response = "." Then LocInfo.Responses(PadNum - LocInfo.StartNum).Value &= Response
                        End If
                        If bWasEmpty AndAlso LocInfo.Responses(PadNum - LocInfo.StartNum).Value <> "" Then m_iResponseCount += 1
                        LocInfo.Responses(PadNum - LocInfo.StartNum).TimeIn = Now.Ticks
                        RaiseEvent NewResponse(LocInfo.Location, PadNum, Response, DevId)
                    ' Questions and flags are only passed on as events. They take no slot and do
                    ' not change the response count.
                    Case ResponseType.QuestionComment
                        RaiseEvent NewQuestionComment(LocInfo.Location, PadNum, Response, DevId)
                    Case ResponseType.Other
                        RaiseEvent NewFlag(LocInfo.Location, PadNum, Response)
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies the stored participant ranges when every PartLocIndex name matches an in-use
    ''' location and the license covers the total participant count. Otherwise it puts all allowed
    ''' participants into location 0 as 1 to min(total, license) and zeroes every other in-use
    ''' location. Either way the response arrays are resized, which drops stored answers, and the
    ''' group range is rebuilt afterwards.
    ''' </summary>
    Public Sub AdjustPartRange(ByVal PartListIndex As String)
        Dim iLoc As Integer
        Dim iPL As Integer
        Dim bValid As Boolean = True
        Dim bFound As Boolean = False
        Dim bComplete As Boolean = False
        Dim iLicense As Long = GetLicenseCapacity()
        Dim iTotalParts As Integer = 0
        For iPL = 0 To UBound(m_oPartLocRanges.PartLoc)
            iTotalParts += m_oPartLocRanges.PartLoc(iPL).Count
        Next
        ' Stops at the first name with no matching in-use location, so bFound is only True
        ' afterwards if every name matched.
        For iPL = 0 To UBound(m_oPartLocRanges.PartLoc)
            bFound = False
            For iLoc = 0 To UBound(m_tLocInfo)
                If m_tLocInfo(iLoc).InUse Then
                    If m_tLocInfo(iLoc).Location = m_oPartLocRanges.PartLocIndex(iPL) Then
                        bFound = True
                        Exit For
                    End If
                End If
            Next
            If Not bFound Then Exit For
        Next
        If bFound AndAlso iLicense >= iTotalParts Then
            For iPL = 0 To UBound(m_oPartLocRanges.PartLoc)
                For iLoc = 0 To UBound(m_tLocInfo)
                    If m_tLocInfo(iLoc).InUse Then
                        If m_tLocInfo(iLoc).Location = m_oPartLocRanges.PartLocIndex(iPL) Then
                            m_tLocInfo(iLoc).StartNum = m_oPartLocRanges.PartLoc(iPL).StartNum
                            m_tLocInfo(iLoc).EndNum = m_oPartLocRanges.PartLoc(iPL).EndNum
                            ReDim m_tLocInfo(iLoc).Responses(m_tLocInfo(iLoc).EndNum - m_tLocInfo(iLoc).StartNum)
                            Exit For
                        End If
                    End If
                Next
            Next
        Else
            If iLicense < iTotalParts Then iTotalParts = iLicense
            For iLoc = 0 To UBound(m_tLocInfo)
                If m_tLocInfo(iLoc).InUse Then
                    ' Only index 0 gets a range here. If location 0 is not in use, no location
                    ' gets one.
                    If iLoc = 0 Then
                        m_tLocInfo(iLoc).StartNum = 1
                        m_tLocInfo(iLoc).EndNum = iTotalParts
                        ReDim m_tLocInfo(iLoc).Responses(m_tLocInfo(iLoc).EndNum - m_tLocInfo(iLoc).StartNum)
                    Else
                        m_tLocInfo(iLoc).StartNum = 0
                        m_tLocInfo(iLoc).EndNum = 0
                        ReDim m_tLocInfo(iLoc).Responses(0)
                    End If
                End If
            Next
        End If
        ' Called with False after the per-location ranges change so the grouped range is worked
        ' out again from them.
        SetGroupLocationRange(False)
    End Sub

    ''' <summary>
    ''' Forwards the form's numeric presenter command unchanged.
    ''' </summary>
    Private Sub m_oFrmKP_NewPresenterCommand(ByVal CmdVal As Integer) Handles m_oFrmKP.NewPresenterCommand
        RaiseEvent NewPresenterCommand(CmdVal)
    End Sub
End Class
