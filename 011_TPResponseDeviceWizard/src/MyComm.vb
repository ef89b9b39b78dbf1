' Wraps a System.IO.Ports.SerialPort so that callers can configure it, open and close it, write
' text and read whatever has arrived, with an index number and a free-form tag kept alongside.
' Opening and closing never throw; the outcome is recorded as text in PortStatus. When the port
' reports incoming data, DataReceived is raised with the port name and index, so one handler can
' serve several instances and then read Input from the right one.
Imports System.IO.Ports
Class MyComm
    Private m_iIndex As Integer = 0
    Private m_sTag As String = ""
    Private m_sStatus As String
    Private m_oIM As MyInputMode = MyInputMode.InputMode_Text
    Public Event DataReceived(ByVal Location As String, ByVal Index As Integer)
    Public WithEvents m_oPort As SerialPort
    ''' <summary>
    ''' RTS and DTR are raised on every port this class creates. WriteTimeout is 1 ms, so a write
    ''' that cannot finish almost at once times out and is silently dropped by Output.
    ''' </summary>
    Sub New(ByVal NewIndex As Integer)
        m_iIndex = NewIndex
        m_oPort = New SerialPort
        m_oPort.RtsEnable = True
        m_oPort.DtrEnable = True
        m_oPort.WriteTimeout = 1
    End Sub
    Public ReadOnly Property Index() As Integer
        Get
            Return m_iIndex
        End Get
    End Property
    Public Property Tag() As String
        Get
            Return m_sTag
        End Get
        Set(ByVal Value As String)
            m_sTag = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter catches every failure, such as a missing or busy port, and stores the exception
    ''' message in PortStatus. The getter reports the real port state, so check it after setting.
    ''' The status words are fixed English and are not looked up in DISPLAYTEXT.
    ''' </summary>
    Public Property PortOpen() As Boolean
        Get
            Return m_oPort.IsOpen
        End Get
        Set(ByVal Value As Boolean)
            Try
                If Value Then
                    m_oPort.Open()
                    m_sStatus = "Connected"
                Else
                    m_oPort.Close()
                    m_sStatus = "Disconnected"
                End If
            Catch ex As Exception
                m_sStatus = ex.Message
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Nothing until PortOpen has first been set.
    ''' </summary>
    Public ReadOnly Property PortStatus() As String
        Get
            Return m_sStatus
        End Get
    End Property
    ''' <summary>
    ''' SerialPort refuses a new name while the port is open, so close the port before changing it.
    ''' </summary>
    Public Property CommPort() As String
        Get
            Return m_oPort.PortName
        End Get
        Set(ByVal Value As String)
            m_oPort.PortName = Value
        End Set
    End Property
    Public Enum MyInputMode
        InputMode_Text
        InputMode_Binary
    End Enum
    Public Property InputMode() As MyInputMode
        Get
            Return m_oIM
        End Get
        Set(ByVal Value As MyInputMode)
            m_oIM = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns a String in text mode, a Byte array in binary mode, or an empty String when the port
    ''' is closed, so callers must check the type. The array is sized from BytesToRead at the moment
    ''' of the call; with 0 bytes waiting it is empty.
    ''' </summary>
    Public ReadOnly Property Input() As Object
        Get
            If m_oPort.IsOpen Then
                If m_oIM = MyInputMode.InputMode_Text Then
                    Return m_oPort.ReadExisting()
                Else
                    Dim iChunk(m_oPort.BytesToRead - 1) As Byte
                    m_oPort.Read(iChunk, 0, iChunk.Length)
                    Return iChunk
                End If
            Else
                Return ""
            End If
        End Get
    End Property
    Public WriteOnly Property Break() As Boolean
        Set(ByVal Value As Boolean)
            If m_oPort.IsOpen Then
                m_oPort.BreakState = Value
            End If
        End Set
    End Property
    Public WriteOnly Property BaudRate() As Integer
        Set(ByVal Value As Integer)
            m_oPort.BaudRate = Value
        End Set
    End Property

    Public WriteOnly Property Parity() As System.IO.Ports.Parity
        Set(ByVal Value As System.IO.Ports.Parity)
            m_oPort.Parity = Value
        End Set
    End Property
    Public WriteOnly Property DataBits() As Integer
        Set(ByVal Value As Integer)
            m_oPort.DataBits = Value
        End Set
    End Property
    Public WriteOnly Property StopBits() As System.IO.Ports.StopBits
        Set(ByVal Value As System.IO.Ports.StopBits)
            m_oPort.StopBits = Value
        End Set
    End Property
    Public WriteOnly Property Flow() As Handshake
        Set(ByVal Value As Handshake)
            m_oPort.Handshake = Value
        End Set
    End Property
    Public WriteOnly Property Output() As String
        Set(ByVal Value As String)
            If m_oPort.IsOpen Then
                Try
                    m_oPort.Write(Value)
                Catch ex As Exception
                End Try
            End If
        End Set
    End Property
    ''' <summary>
    ''' Sets how many bytes must be waiting before the port raises DataReceived. Where the runtime
    ''' has no setter, the old value stays in place without any error.
    ''' </summary>
    Public Property Threshold() As Integer
        Get
            Return m_oPort.ReceivedBytesThreshold
        End Get
        Set(ByVal Value As Integer)
            ' Mono's SerialPort has no setter for it.
            Try
                m_oPort.ReceivedBytesThreshold = Value
            Catch ex As NotImplementedException
            End Try
        End Set
    End Property

    ''' <summary>
    ''' SerialPort raises this on a worker thread rather than the UI thread, so handlers of this
    ''' class's DataReceived event also run there.
    ''' </summary>
    Private Sub m_oPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles m_oPort.DataReceived
        RaiseEvent DataReceived(m_oPort.PortName, m_iIndex)
    End Sub
End Class
