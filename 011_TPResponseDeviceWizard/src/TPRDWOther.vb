Option Strict Off
Option Explicit On

Imports System.Net

''' <summary>
''' State shared by the wizard, the polling form and the hash lists: the locations (receivers,
''' serial ports and the vPad port) with their keypad ranges and response slots, the poll
''' settings and the licence, settings and enterprise manager objects.
''' </summary>
Module TPRDWOther
    'Placeholders for ";", "," and "/" inside text answers, as the session readers undo them
    Public Const DEL1 As String = "|smicln|"
    Public Const DEL2 As String = "|cma|"
    Public Const DEL3 As String = "|slsh|"

    Public Enum ResponseType
        SingleDigit
        TextInput
        QuestionComment
        Other
    End Enum

    ' The values go to the vPads in vp2SETMODE.
    Public Enum vpPollMode
        ''' <summary>
        ''' These numbers are what the vPads receive, so renumbering a member changes which mode a
        ''' vPad is put in.
        ''' </summary>
        vpSilent = 0
        vpSingle = 1
        vpMulti = 2
        vpText = 3
        vpMtoM = 4
    End Enum

    Public Structure ResponseInfo
        Dim Value As String
        Dim TimeIn As Long
    End Structure

    Public Structure LocationInfo
        Dim Type As String
        Dim Tag As String
        ''' <summary>
        ''' StartNum and EndNum form an inclusive keypad range. CheckRanges sizes Responses to
        ''' EndNum-StartNum+1 slots, and sets both numbers to 0 for a location it cuts out.
        ''' </summary>
        Dim StartNum As Long
        Dim EndNum As Long
        Dim SBuffer As String
        Dim BBuffer() As Byte
        Dim HasBytes As Boolean
        Dim RType As ResponseType
        Dim Location As String
        Dim ID As String
        Dim Description As String
        Dim Channel As Integer
        ''' <summary>
        ''' Only in-use locations count in CheckRanges and SetGroupLocationRange.
        ''' </summary>
        Dim InUse As Boolean
        Dim HashList As TTHashList
        Dim Responses() As ResponseInfo
    End Structure

    Public Class vPadData
        Public Data As String
        Public Index As Integer
        Public Sub New(ByVal Text As String, ByVal ConnectionID As Integer)
            Data = Text
            Index = ConnectionID
        End Sub
    End Class

    Public Class NewPollItem
        Public DeviceNumber As String
        Public DeviceID As String
        Public Location As String
        Public Response As String
        Public Icon As String
        Public Sub New(ByVal Number As String, ByVal DevID As String, ByVal Loc As String, ByVal Resp As String, ByVal TIcon As String)
            DeviceNumber = Number
            DeviceID = DevID
            Location = Loc
            Response = Resp
            Icon = TIcon
        End Sub
    End Class

    Public Class vPadOnline
        Public Socket As Integer
    End Class

    'The vPads that identified themselves, by device ID
    Public Structure vPadCollection
        ''' <summary>
        ''' Initialize must run before any other member, because m_oPads is Nothing until then. A
        ''' copy of the structure shares the same table.
        ''' </summary>
        Private m_oPads As Hashtable
        Public Sub Initialize()
            m_oPads = Hashtable.Synchronized(New Hashtable)
        End Sub
        Public Sub Clear()
            m_oPads.Clear()
        End Sub
        Public Function Contains(ByVal DeviceID As String) As Boolean
            Return m_oPads.Contains(DeviceID)
        End Function
        Public Sub Add(ByVal DeviceID As String, ByVal ConnectionID As Integer)
            Dim oPad As New vPadOnline
            oPad.Socket = ConnectionID
            ' Index assignment replaces an existing entry, so a device ID that comes back on a new
            ' connection points to the new one instead of throwing as Hashtable.Add would.
            m_oPads(DeviceID) = oPad
        End Sub
        Default Public ReadOnly Property Item(ByVal DeviceID As String) As vPadOnline
            Get
                ' An unknown device ID gives Nothing, not an exception.
                Return m_oPads(DeviceID)
            End Get
        End Property
        Public Sub RemoveBySocket(ByVal ConnectionID As Integer)
            SyncLock m_oPads.SyncRoot
                ' The keys are copied into an ArrayList first, because removing from the live Keys
                ' collection while enumerating it would throw. The SyncLock keeps other threads
                ' out during the scan, and every pad on that connection is removed.
                For Each sID As String In New ArrayList(m_oPads.Keys)
                    If CType(m_oPads(sID), vPadOnline).Socket = ConnectionID Then m_oPads.Remove(sID)
                Next
            End SyncLock
        End Sub
    End Structure

    Public m_ovPads As vPadCollection

    'Locations
    Public m_tLocInfo() As LocationInfo
    Public m_tGroupLocInfo As LocationInfo
    Public m_sLocIndex() As String
    Public m_iLocationCnt As Integer
    ''' <summary>
    ''' -1 means no location is bound to the vPad port.
    ''' </summary>
    Public m_ivPadLocationIndex As Integer = -1
    Public m_iGoodPorts() As Integer

    'Flags
    Public m_bMoveOn As Boolean
    Public m_bFoundHardware As Boolean
    Public m_bSearching As Boolean
    Public m_bUseEntMgr As Boolean
    Public m_bZeroBased As Boolean
    Public m_bAllowFeedback As Boolean
    Public m_bPollingOpen As Boolean
    Public m_bMatchingOpen As Boolean
    Public m_bFinished As Boolean
    Public m_bAllowDupResps As Boolean
    Public _RangeChanged As Boolean
    Public _Cancelled As Boolean

    'Polling
    Public m_iHighAnswerNum As Integer = 10
    Public m_iLowAnswerNum As Integer = 1
    Public m_eMode As vpPollMode = vpPollMode.vpSilent
    Public m_lRespAllowedPerDevice As Long = 1
    Public m_iResponseCount As Integer
    Public _PollingStartTime As Long
    Public _PollingEndTime As Long
    Public m_iConnectionsAllocated As Integer
    Public m_iNumCons As Integer

    'Shared objects
    Public m_oSettings As TPRDWSettings
    Public m_oLicenseObj As ZaltaRo.ZaltaRo
    Public m_oRIDevice As ResponsiveInnovations.RIDevice
    Public m_oEnterpriseManager As LicenseManager.LMWebService
    Public m_sClass As String
    Public m_oUnlicensedDevices As New ArrayList
    Public m_oDeviceHash As New Hashtable
    Public m_iCurCap As Integer
    Public m_sRDPresenterID As String

    Public Function GetLicenseCapacity() As Integer
        ' Caches the capacity in m_iCurCap, which CheckRanges reads, so this must run before
        ' CheckRanges.
        m_iCurCap = m_oLicenseObj.Capacity
        Return m_iCurCap
    End Function

    Public Sub ClearLocations()
        ' Leaves one blank location at index 0 with range 1 to 5 while the count is reset to 0. It
        ' reads m_oSettings.CID, so the settings must already be loaded.
        ReDim m_tLocInfo(0)
        ReDim m_sLocIndex(0)
        m_tLocInfo(0).Type = ""
        m_tLocInfo(0).Tag = ""
        m_tLocInfo(0).Location = ""
        m_tLocInfo(0).SBuffer = ""
        m_tLocInfo(0).ID = m_oSettings.CID
        m_tLocInfo(0).StartNum = 1
        m_tLocInfo(0).EndNum = 5
        m_tLocInfo(0).HashList = New TTHashList()
        m_sLocIndex(0) = ""
        m_iLocationCnt = 0
        m_ivPadLocationIndex = -1
    End Sub

    ''' <summary>
    ''' The group "ALL" spans the ranges of the in-use locations, from the lowest start to the
    ''' highest end, with one response slot a number. NewHashList gives it a fresh hash list.
    ''' </summary>
    Public Sub SetGroupLocationRange(ByVal NewHashList As Boolean)
        Dim lStart As Long = 0
        Dim lEnd As Long = 0
        For i As Integer = 0 To UBound(m_tLocInfo)
            With m_tLocInfo(i)
                ' Ranges with a start of 0 or an end below the start are skipped, which includes
                ' locations that CheckRanges has zeroed.
                If .InUse AndAlso .StartNum > 0 AndAlso .EndNum >= .StartNum Then
                    If lStart = 0 Or .StartNum < lStart Then lStart = .StartNum
                    If .EndNum > lEnd Then lEnd = .EndNum
                End If
            End With
        Next
        m_tGroupLocInfo.InUse = lStart > 0
        ' With no usable range the group falls back to 1 to 1 with InUse False, so Responses still
        ' gets one slot.
        If lStart = 0 Then lStart = 1 : lEnd = 1
        m_tGroupLocInfo.StartNum = lStart
        m_tGroupLocInfo.EndNum = lEnd
        ' Ranges 3 to 7 and 10 to 12 give a group of 3 to 12 and ten slots, indices 0 to 9.
        ' Numbers 8 and 9, which belong to no location, still get slots.
        ReDim m_tGroupLocInfo.Responses(CInt(lEnd - lStart))
        ' An existing hash list is kept unless a new one is asked for, but its key range is
        ' updated below either way.
        If NewHashList Or m_tGroupLocInfo.HashList Is Nothing Then
            m_tGroupLocInfo.HashList = New TTHashList()
            m_tGroupLocInfo.HashList.Location = m_tGroupLocInfo.Location
        End If
        m_tGroupLocInfo.HashList.StartKey = lStart
        m_tGroupLocInfo.HashList.EndKey = lEnd
    End Sub

    ''' <summary>
    ''' Cuts the ranges of the in-use locations, in order, to the licence capacity, and gives
    ''' each one slot a number.
    ''' </summary>
    Public Sub CheckRanges()
        ' With capacity 10, location A at 1 to 6 stays and leaves 4. Location B at 20 to 30 is cut
        ' to 20 to 23 and leaves 0. Any later location becomes 0 to 0.
        Dim lRemaining As Long = m_iCurCap
        For i As Integer = 0 To UBound(m_tLocInfo)
            With m_tLocInfo(i)
                If .InUse Then
                    If .StartNum < 1 Or .EndNum < .StartNum Or lRemaining < 1 Then
                        .StartNum = 0
                        .EndNum = 0
                    ElseIf .EndNum - .StartNum + 1 > lRemaining Then
                        .EndNum = .StartNum + lRemaining - 1
                    End If
                    If .StartNum > 0 Then lRemaining -= .EndNum - .StartNum + 1
                    ' ReDim without Preserve clears the stored responses whenever the size
                    ' changes. A zeroed location still gets one slot, because 0-0 is 0.
                    If .Responses Is Nothing OrElse UBound(.Responses) <> .EndNum - .StartNum Then ReDim .Responses(CInt(.EndNum - .StartNum))
                End If
            End With
        Next
        SetGroupLocationRange(False)
    End Sub

    Public Function LTrimZeros(ByVal Value As String) As String
        ' Every leading zero goes, so "007" gives "7" and "000" gives an empty string.
        Return Value.TrimStart("0"c)
    End Function

    Public Function GetLocalIP(ByVal HostName As String) As String
        ' Returns the first IPv4 address, or an empty string if there is none. Dns.GetHostEntry
        ' throws for a host name that cannot be resolved.
        For Each oAddress As IPAddress In Dns.GetHostEntry(HostName).AddressList
            If oAddress.AddressFamily = Sockets.AddressFamily.InterNetwork Then Return oAddress.ToString
        Next
        Return ""
    End Function

    Public Function ByteToBinary(ByVal Value As Byte) As String
        ' Pads to eight digits, so 5 gives "00000101".
        Return Convert.ToString(Value, 2).PadLeft(8, "0"c)
    End Function

    Public Sub FormatFormButtons(ByVal Parent As Control)
        For Each ctl As Control In Parent.Controls
            If TypeOf ctl Is ButtonBase Then CType(ctl, ButtonBase).FlatStyle = FlatStyle.System
            ' Recurses into container controls so that buttons inside panels and group boxes are
            ' restyled too.
            If ctl.Controls.Count > 0 Then FormatFormButtons(ctl)
        Next
    End Sub
End Module
