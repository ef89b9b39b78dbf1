' Gives each uppercased device ID a number within StartKey..EndKey and keeps one participant-info
' string per number in PInfoList, at position number minus StartKey. GetNumber is the main entry
' point. It returns a known device's number, or renumbers a device whose number has fallen out of
' range. When new devices are allowed, it checks licensing and then calls AddValue to take the
' next free number. ClearList, run by the constructor, resets the counters, but EndKey must still
' be set above zero before any number is handed out.
Option Strict Off
Option Explicit On
Imports TPResponseDeviceWizard.TPRDWOther
Public Class TTHashList
    ''' <summary>
    ''' Next number AddValue tries; it only moves forward until StartKey or ClearList resets it.
    ''' </summary>
    Private m_lKeyNum As Long
    Private m_lStartingKey As Long
    Private m_lEndingKey As Long
    Private m_sLoc As String
    Private m_bFromList As Boolean

    ''' <summary>
    ''' Maps an uppercased device ID to its Long number; numbers are unique because AddValue skips
    ''' any value already present.
    ''' </summary>
    Dim DeviceHash As New Hashtable
    Public Count As Integer
    Dim PInfoList As New List(Of String)

    Public ReadOnly Property ParticipantInfoList As List(Of String)
        Get
            Return PInfoList
        End Get
    End Property

    ''' <summary>
    ''' The ID is looked up as given, not uppercased, so it must already match the stored uppercase
    ''' form.
    ''' </summary>
    Public Sub AddParticipantInfo(ByVal DeviceID As String, ByVal ParticipantInfo As String)
        If DeviceHash.Contains(DeviceID) = True Then
            Dim index As Long = DeviceHash.Item(DeviceID) - m_lStartingKey
            PInfoList(index) = ParticipantInfo
        End If
    End Sub
    ''' <summary>
    ''' Index is 1-based: Index 1 reads PInfoList(0), and an Index above Count gives "".
    ''' </summary>
    Default Public ReadOnly Property ParticipantInfo(ByVal Index As Integer) As String
        Get
            If Index <= PInfoList.Count Then
                Return PInfoList.Item(Index - 1)
            End If
            Return ""
        End Get
    End Property
    Default Public ReadOnly Property ParticipantInfo(ByVal DeviceID As String) As String
        Get
            If PInfoList.Count > 0 AndAlso DeviceHash.Contains(DeviceID) Then
                Dim index As Long = DeviceHash.Item(DeviceID)
                Return PInfoList.Item(index - m_lStartingKey)
            End If
            Return ""
        End Get
    End Property

    Public Sub ClearList()
        m_lKeyNum = 1
        m_lStartingKey = 1
        DeviceHash.Clear()
        PInfoList.Clear()
    End Sub

    Public Function AddValue(ByVal Data As String, Optional ByVal PInfo As String = "") As Integer
        ' A result of 0 means no number was given; EndKey starts at 0, so this returns 0 until
        ' EndKey is set.
        If m_lKeyNum = 0 Or m_lKeyNum > m_lEndingKey Then
            Return 0
        Else
            If Data <> "" Then
                Data = UCase(Data)
                'Don't want to double up on same ID number
                If DeviceHash.Contains(Data) = False Then
                    'Find next available slot
                    While DeviceHash.ContainsValue(m_lKeyNum)
                        m_lKeyNum += 1
                    End While
                    ' The skip loop can pass EndKey when every remaining number is taken, so the
                    ' range is checked again.
                    If m_lKeyNum > m_lEndingKey Then Return 0
                    DeviceHash.Add(Data, m_lKeyNum)
                    ' Pads with blanks so the info lands at its slot, e.g. StartKey 1, number 4
                    ' and one entry adds two blanks, then appends at index 3.
                    While PInfoList.Count < m_lKeyNum - m_lStartingKey
                        PInfoList.Add("")
                    End While
                    If PInfoList.Count > m_lKeyNum - m_lStartingKey Then
                        PInfoList(m_lKeyNum - m_lStartingKey) = PInfo
                    Else
                        PInfoList.Add(PInfo)
                    End If
                    m_lKeyNum += 1
                End If
                ' A duplicate ID returns its existing number without touching its info.
                Return DeviceHash(Data)
            Else
                ' An empty ID still uses up a number and a blank info slot, and returns -1.
                PInfoList.Add("")
                m_lKeyNum += 1
                Return -1
            End If
        End If
    End Function

    Public Function Contains(ByVal Data As String) As Boolean
        Return DeviceHash.Contains(UCase(Data))
    End Function

    Public Function GetNumber(ByVal Data As String, Optional ByVal PInfo As String = "") As Integer
        Dim lrealindex As Long
        Dim sTempPInfo As String = ""

        Data = UCase(Data)

        If DeviceHash.Contains(Data) Then
            If m_bUseEntMgr AndAlso m_oUnlicensedDevices.Contains(Data) Then Return 0

            lrealindex = DeviceHash.Item(Data)
            ' A number outside the current Start/End range gets re-added, so the device receives a
            ' new number in range. It keeps its participant info when its slot is at or above
            ' StartKey.
            If lrealindex < m_lStartingKey Or lrealindex > m_lEndingKey Then
                DeviceHash.Remove(Data)
                If lrealindex >= m_lStartingKey Then
                    sTempPInfo = PInfoList.Item(lrealindex - m_lStartingKey)
                    PInfoList(lrealindex - m_lStartingKey) = ""
                End If
                ' The removed ID takes the next free number from m_lKeyNum, carrying the saved
                ' info, or "" if the old slot was below StartKey.
                Return Me.AddValue(Data, sTempPInfo)
            Else
                Return DeviceHash.Item(Data)
            End If
        Else
            ' With FromList set and no enterprise manager, unknown IDs are refused with 0.
            If Me.m_bFromList = False Or m_bUseEntMgr = True Then
                Dim lReturn As Integer
                'Use Enterprise License Manager Web Service if user has licensed it
                If m_bUseEntMgr Then
                    If m_oUnlicensedDevices.Contains(Data) Then Return 0
                    ' A rejected ID is remembered, so later calls return 0 without sending it
                    ' again.
                    If Not m_oEnterpriseManager.SendDeviceIDs(New String() {Data}, m_sClass) Then
                        m_oUnlicensedDevices.Add(Data)
                        Return 0
                    End If
                End If

                lReturn = Me.AddValue(Data, PInfo)

                If lReturn > 0 Then
                    ' Records "Location:number" to ID in m_oDeviceHash; an existing entry for that
                    ' key is kept, not replaced.
                    If Not m_oDeviceHash.Contains(m_sLoc & ":" & lReturn.ToString()) Then
                        m_oDeviceHash.Add(m_sLoc & ":" & lReturn.ToString(), Data)
                    End If
                End If
                Return lReturn
            Else
                Return 0
            End If
        End If
    End Function

    Public Property Location() As String
        Get
            Return m_sLoc
        End Get
        Set(ByVal sLocation As String)
            m_sLoc = sLocation
        End Set
    End Property

    Public Property StartKey() As Long
        Get
            Return m_lStartingKey
        End Get
        Set(ByVal lInValue As Long)
            ' Restarts numbering at the new start but keeps existing mappings; GetNumber renumbers
            ' those now out of range.
            m_lStartingKey = lInValue
            m_lKeyNum = lInValue
        End Set
    End Property

    Public Property EndKey() As Long
        Get
            Return m_lEndingKey
        End Get
        Set(ByVal lInValue As Long)
            m_lEndingKey = lInValue
        End Set
    End Property

    Public Property FromList() As Boolean
        Get
            FromList = m_bFromList
        End Get
        Set(ByVal bFromListValue As Boolean)
            m_bFromList = bFromListValue
        End Set
    End Property
    Public Sub New()
        Me.ClearList()
    End Sub
End Class
