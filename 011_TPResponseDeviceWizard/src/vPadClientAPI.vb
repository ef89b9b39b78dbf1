' Wraps a TCP client connection behind properties and events. Connect resolves the host and starts
' an asynchronous connect. WhenConnected then starts a reader thread running Read, which polls the
' stream and raises OnDataIn, OnDisconnected or OnError. Send, SendLine and the DataToSend
' properties start asynchronous writes that SendCallback completes, but only while bConn is True.
' The flags bConn, bConnecting and ContinueProcess are shared by the caller's thread, the socket
' callbacks and the reader thread, and they decide which calls take effect. Events are raised on
' whichever thread notices the change, not on the caller's thread.
Imports System
Imports System.Text
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class vPadClientAPI
    Private bConnecting As Boolean = False
    Private m_sHost As Socket
    Private m_oHostEntry As IPHostEntry
    Private m_oIPAddress As IPAddress
    Private m_oIPEndPoint As IPEndPoint
    Private m_iPort As Integer
    Private m_iBackL As Integer
    Private m_bWork As Boolean = False

    Private bSingleLineMode As Boolean = False
    Private Shared data As String = Nothing
    Private Shared allDone As New ManualResetEvent(False)

    ''' <summary>
    ''' Only the EOL and EOLB properties read or write this terminator; SendLine appends CrLf on its
    ''' own.
    ''' </summary>
    Private sEOL As String = ControlChars.CrLf
    ''' <summary>
    ''' Read and written only through AcceptData.
    ''' </summary>
    Private bEnabled As Boolean = True
    Private bKeepAlive As Boolean = False
    Private iCounter As Integer
    ''' <summary>
    ''' Set when the connect callback runs and cleared by WhenDisconnected, by a failed EndConnect
    ''' and by Read when the link ends; Send, Disconnect and LocalPort test it.
    ''' </summary>
    Private bConn As Boolean

    ''' <summary>
    ''' Shared by every instance and overwritten on each send, so it holds the length of the last
    ''' buffer passed to BeginSend, not a total: sending "AB" and then "CDE" leaves 3.
    ''' </summary>
    Private Shared LBytesSent As Integer = 0
    Private Shared bLinger As Boolean = True
    Private endIP As String
    Private endPrt As Integer
    Private ThreadReader As Thread
    ''' <summary>
    ''' Loop condition of the reader thread: WhenConnected sets it before starting the thread, and
    ''' Disconnect clears it and then waits for the thread to return.
    ''' </summary>
    Private ContinueProcess As Boolean

    ''' <summary>
    ''' Builds an endpoint and an unconnected socket for port 1001 on the first local address, and
    ''' stores 5 in m_iBackL; nothing is bound or connected until Connect replaces the socket.
    ''' </summary>
    Public Sub New()
        bEnabled = True
        bConn = False
        m_iBackL = 5
        iCounter = 1
        m_iPort = 1001
        ' The first local address decides the address family of the sockets made here and in
        ' LocalPort; Connect takes the remote address's family.
        m_oHostEntry = Dns.GetHostEntry(Dns.GetHostName())
        m_oIPAddress = m_oHostEntry.AddressList(0)
        m_oIPEndPoint = New _
            IPEndPoint(m_oIPAddress, m_iPort)
        m_sHost = New _
            Socket(m_oIPAddress.AddressFamily, _
            SocketType.Stream, ProtocolType.Tcp)
    End Sub

    'Class ConnectionStatusEventArgs
    Public Class ConnectionStatusEventArgs
        Public ConnectionEvent As String
        Public StatusCode As Integer
        Public Description As String
    End Class

    'Class ConnectedEventArgs
    Public Class ConnectedEventArgs
        Public statusCode As Integer = 0
        Public description As String = "OK"
    End Class

    'Class DisconnectedEventArgs
    Public Class DisconnectedEventArgs
        Public statusCode As Integer = 0
        Public description As String = "OK"
    End Class

    'Class DataInEventArgs
    Public Class DataInEventArgs
        Public text As String
        Public textB As Byte()
        Public EOL As Boolean = True
    End Class

    'Class ErrorEventArgs
    Public Class ErrorEventArgs
        Public errorCode As Integer
        Public description As String
    End Class

    'Class ReadyToSendEventArgs
    Public Class ReadyToSendEventArgs
    End Class

    'Class OnConnectedEventHandler
    Public Delegate Sub OnConnectedEventHandler(ByVal e As ConnectedEventArgs)

    'Class OnConnectionStatusEventHandler
    Public Delegate Sub OnConnectionStatusEventHandler( _
        ByVal e As ConnectionStatusEventArgs)

    'Class OnDataInEventHandler
    Public Delegate Sub OnDataInEventHandler(ByVal e As DataInEventArgs)

    'Class OnDisconnectedEventHandler 
    Public Delegate Sub OnDisconnectedEventHandler(ByVal e As DisconnectedEventArgs)

    'Class OnErrorEventHandler
    Public Delegate Sub OnErrorEventHandler(ByVal e As ErrorEventArgs)

    'Class OnReadyToSendEventHandler
    Public Delegate Sub OnReadyToSendEventHandler( _
        ByVal e As ReadyToSendEventArgs)

    Property AcceptData() As Boolean
        Get
            AcceptData = bEnabled
        End Get
        Set(ByVal Value As Boolean)
            bEnabled = Value
        End Set
    End Property

    ReadOnly Property BytesSent() As Integer
        Get
            BytesSent = LBytesSent
        End Get
    End Property

    ''' <summary>
    ''' Setting True connects to the RemoteHost and RemotePort last stored, so set those first;
    ''' because the connect finishes asynchronously, reading the property right afterwards can still
    ''' give False.
    ''' </summary>
    Property Connected() As Boolean
        Get
            Connected = bConn
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Call Connect(endIP, endPrt)
            Else
                Call Disconnect()
            End If
        End Set
    End Property

    WriteOnly Property DataToSend() As String
        Set(ByVal Value As String)
            Call Send(Value)
        End Set
    End Property

    WriteOnly Property DataToSendB() As Byte()
        Set(ByVal Value As Byte())
            Call Send(Value)
        End Set
    End Property

    ''' <summary>
    ''' The index argument is ignored, so every index reads and writes the same terminator.
    ''' </summary>
    Default Property EOL(ByVal index As Integer) As String
        Get
            EOL = sEOL
        End Get
        Set(ByVal Value As String)
            sEOL = Value
        End Set
    End Property

    ''' <summary>
    ''' Goes through ASCII, so a byte above 127 set here reads back as the '?' byte.
    ''' </summary>
    Property EOLB(ByVal index As Integer) As Byte()
        Get
            EOLB = System.Text.Encoding.ASCII.GetBytes(sEOL)
        End Get
        Set(ByVal Value As Byte())
            sEOL = System.Text.Encoding.ASCII.GetString(Value)
        End Set
    End Property

    Property KeepAlive() As Boolean
        Get
            KeepAlive = bKeepAlive
        End Get
        Set(ByVal Value As Boolean)
            bKeepAlive = Value
        End Set
    End Property

    Property Linger() As Boolean
        Get
            Linger = bLinger
        End Get
        Set(ByVal Value As Boolean)
            bLinger = Value
            ' Applies the linger setting, with a 5 second timeout, to the current socket only; a
            ' socket later created by Connect or LocalPort does not receive it.
            m_sHost.LingerState = New LingerOption(Value, 5)
        End Set
    End Property

    ''' <summary>
    ''' The index is ignored; this reports the address picked in New, not the address of the
    ''' connected socket.
    ''' </summary>
    ReadOnly Property LocalAddress(ByVal index As Integer) As String
        Get
            LocalAddress = m_oIPAddress.ToString()
        End Get
    End Property

    ReadOnly Property LocalHost(ByVal index As Integer) As String
        Get
            LocalHost = Dns.GetHostName()
        End Get
    End Property

    ''' <summary>
    ''' While connected, setting the port disconnects, creates a new socket and then reconnects
    ''' synchronously to RemoteHost and RemotePort. The new local endpoint is stored, but this
    ''' setter never binds the socket to it.
    ''' </summary>
    Property LocalPort() As Integer
        Get
            LocalPort = m_iPort
        End Get
        Set(ByVal Value As Integer)
            Dim LConn As Boolean = bConn
            If bConn Then
                m_sHost.Disconnect(True)
            End If
            m_iPort = Value
            m_oIPEndPoint = New IPEndPoint(m_oIPAddress, m_iPort)
            m_sHost = New Socket(m_oIPAddress.AddressFamily, _
            SocketType.Stream, ProtocolType.Tcp)
            If LConn Then
                Dim localEndPoint As New IPEndPoint(Dns.GetHostEntry(endIP).AddressList(0), endPrt)
                m_sHost.Connect(localEndPoint)
            End If
        End Set
    End Property

    Property RemoteHost() As String
        Get
            RemoteHost = endIP
        End Get
        Set(ByVal Value As String)
            endIP = Value
        End Set
    End Property

    Property RemotePort() As Integer
        Get
            RemotePort = endPrt
        End Get
        Set(ByVal Value As Integer)
            endPrt = Value
        End Set
    End Property

    Property SingleLineMode() As Boolean
        Get
            SingleLineMode = bSingleLineMode
        End Get
        Set(ByVal Value As Boolean)
            bSingleLineMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts any string, applies nothing and always returns an empty string.
    ''' </summary>
    Public Function Config(ByVal ConfigurationString As String) As String
        Config = ""
    End Function

    Public Sub Connect(ByVal Host As String, ByVal Port As Integer)
        Dim remoteEP As IPEndPoint
        ' Ignored while a connect is pending or a connection is open. bConnecting is cleared in
        ' WhenConnected, or here when the lookup or BeginConnect throws. The call returns before
        ' the connection completes; OnConnected or OnError reports the outcome.
        If Not bConnecting And Not bConn Then
            bConnecting = True
            endIP = Host
            endPrt = Port
            Try
                ' Uses the first address DNS returns for Host, and the socket takes that address's
                ' family; for example, it is IPv6 when the list starts with an IPv6 address.
                remoteEP = _
                    New IPEndPoint(Dns.GetHostEntry(endIP).AddressList(0), endPrt)
                m_sHost = _
                    New Socket(remoteEP.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
                m_sHost.BeginConnect(remoteEP, _
                    New AsyncCallback(AddressOf WhenConnected), _
                    m_sHost)
            Catch
                bConnecting = False
                ' The exception reaches the caller after the flag is reset, so Connect can be
                ' tried again.
                Throw
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Disconnect must not be called from an OnDataIn or OnDisconnected handler raised by Read,
    ''' because those run on the reader thread and Join would then wait on its own thread.
    ''' </summary>
    Public Sub Disconnect()
        ContinueProcess = False
        If Not ThreadReader Is Nothing Then
            If ThreadReader.IsAlive Then
                ThreadReader.Join()
            End If
        End If
        ' This is the same marker that Read treats as a disconnect request, so a peer running this
        ' class closes its side. Send still works here because Disconnect itself clears
        ' bConn only in WhenDisconnected.
        Send("#?$%Command:Disconnect%$?#")
        ' A connection that the peer or a failed connect already ended has nothing to close.
        If bConn Then
            m_sHost.BeginDisconnect(False, _
                New AsyncCallback( _
                    AddressOf WhenDisconnected), _
                    m_sHost)
        End If
    End Sub

    ''' <summary>
    ''' Only blocks the calling thread for 200 ms; it does not process any window messages.
    ''' </summary>
    Public Sub DoEvents()
        Thread.Sleep(200)
    End Sub

    ''' <summary>
    ''' Encodes as ASCII, so characters outside 0 to 127 are sent as '?'. While not connected, the
    ''' text is dropped without any event. BeginSend returns at once and SendCallback completes the
    ''' send later.
    ''' </summary>
    Public Sub Send(ByVal data As String)
        Dim byteData As Byte()
        If bConn Then
            byteData = Encoding.ASCII.GetBytes(data)
            LBytesSent = byteData.Length
            Try
                m_sHost.BeginSend(byteData, 0, byteData.Length, _
                    SocketFlags.None, New AsyncCallback(AddressOf _
                    SendCallback), m_sHost)
            Catch ex As Exception
                MsgBox(ex.ToString)
                Dim e As ErrorEventArgs = New ErrorEventArgs
                e.description = ex.ToString()
                e.errorCode = 1
                RaiseEvent OnError(e)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sends the array unchanged. It has no catch, so a BeginSend failure reaches the caller
    ''' instead of raising OnError.
    ''' </summary>
    Public Sub Send(ByVal data As Byte())
        Dim byteData As Byte()
        If bConn Then
            byteData = data
            LBytesSent = byteData.Length
            m_sHost.BeginSend(byteData, 0, byteData.Length, _
                SocketFlags.None, New AsyncCallback(AddressOf _
                SendCallback), m_sHost)
        End If
    End Sub

    ''' <summary>
    ''' Always appends CrLf, whatever EOL is set to.
    ''' </summary>
    Public Sub SendLine(ByVal data As String)
        Call Send(data + ControlChars.CrLf)
    End Sub

#Region "Connected Status Events"
    Public Event OnConnected As OnConnectedEventHandler
    Public Event OnConnectionStatus As OnConnectionStatusEventHandler
    Public Event OnDataIn As OnDataInEventHandler
    Public Event OnDisconnected As OnDisconnectedEventHandler
    Public Event OnError As OnErrorEventHandler
    Public Event OnReadyToSend As OnReadyToSendEventHandler
#End Region

    ''' <summary>
    ''' Runs as the BeginConnect callback once the attempt ends, whether or not it succeeded.
    ''' </summary>
    Private Sub WhenConnected(ByVal ar As IAsyncResult)
        Dim newEventArgs As ConnectedEventArgs = New _
            ConnectedEventArgs()
        bConn = True

        newEventArgs.description = "OK"
        newEventArgs.statusCode = 0

        ContinueProcess = True

        ' The reader starts before EndConnect confirms the connection. If EndConnect throws, the
        ' reader is aborted and the client is not connected.
        ThreadReader = New Thread(AddressOf Read)
        ThreadReader.Start()
        Try
            m_sHost.EndConnect(ar)
            RaiseEvent OnConnected(newEventArgs)
        Catch ex As Exception
            MsgBox(ex.ToString)
            bConn = False
            ThreadReader.Abort()
            ThreadReader = Nothing

            Dim e As ErrorEventArgs = New ErrorEventArgs
            e.description = ex.ToString()
            e.errorCode = 1
            RaiseEvent OnError(e)
        End Try
        ' Cleared only after OnConnected or OnError has been raised, so a Connect call made from
        ' those handlers is still ignored.
        bConnecting = False
    End Sub

    ''' <summary>
    ''' Polls every 50 ms. When bytes are waiting, it reads one chunk of at most ReceiveBufferSize
    ''' bytes and raises one OnDataIn for it. A sent message can therefore arrive split over several
    ''' events or merged with the next one.
    ''' </summary>
    Private Sub Read()
        '
        ' Read data from the connected Socket...
        '
        ' This will return immediately regardless of whether
        ' there is data available.  If no data is available
        ' the integer returned will be 0
        '
        Dim numBytes As Integer
        Dim s As String = ""
        Dim myBuffer As Byte()
        Dim ns As NetworkStream

        If m_sHost Is Nothing Then Return

        Try
            ' The stream does not own the socket, so closing it leaves the socket open; every exit
            ' path that ends the link closes m_sHost separately.
            ns = New NetworkStream(m_sHost, False)
        Catch ex As Exception
            MsgBox(ex.ToString())
            ContinueProcess = False
            Dim e As ErrorEventArgs = New ErrorEventArgs
            e.description = ex.ToString()
            e.errorCode = 1
            RaiseEvent OnError(e)
        End Try

        m_sHost.ReceiveTimeout = 100

        Do While ContinueProcess
            ' New Byte(n) {} makes n + 1 bytes, one more than Read is allowed to fill.
            myBuffer = New Byte(m_sHost.ReceiveBufferSize) {}

            If ns.DataAvailable Then
                Try
                    numBytes = ns.Read(myBuffer, 0, m_sHost.ReceiveBufferSize)
                    If (numBytes > 0) Then
                        s = Encoding.ASCII.GetString(myBuffer, 0, numBytes)
                        ' The marker is recognized only when it arrives alone as a whole chunk;
                        ' joined with other text, it is delivered as ordinary data.
                        If s = "#?$%Command:Disconnect%$?#" Then
                            Dim newEventArgs As DisconnectedEventArgs = New _
                                DisconnectedEventArgs()
                            newEventArgs.description = "OK"
                            newEventArgs.statusCode = 0

                            RaiseEvent OnDisconnected(newEventArgs)
                            ' bConn is cleared only after the event, so an OnDisconnected handler
                            ' still sees Connected as True.
                            bConn = False
                            ns.Close()
                            m_sHost.Close()
                            Return
                        End If
                        Console.WriteLine(s)
                        If Not s = "" Then
                            Dim e As DataInEventArgs = New DataInEventArgs
                            e.text = s
                            ' textB holds the bytes of the text received.
                            e.textB = Encoding.ASCII.GetBytes(s)
                            RaiseEvent OnDataIn(e)
                        End If
                    End If
                Catch sex As System.IO.IOException
                Catch sex As System.Net.Sockets.SocketException
                    Dim newEventArgs As DisconnectedEventArgs = New _
                        DisconnectedEventArgs()
                    newEventArgs.description = "OK"
                    newEventArgs.statusCode = 0

                    RaiseEvent OnDisconnected(newEventArgs)
                    bConn = False
                    ns.Close()
                    m_sHost.Close()

                    Return
                End Try
            Else
                '
                ' Pretty lame, but this is how we know the Socket has been
                ' closed at the other end
                '
                Try
                    ns.Write(System.Text.Encoding.ASCII.GetBytes(""), 0, System.Text.Encoding.ASCII.GetBytes("").Length)
                Catch ex As Exception
                    Dim newEventArgs As DisconnectedEventArgs = New _
                        DisconnectedEventArgs()
                    newEventArgs.description = "OK"
                    newEventArgs.statusCode = 0

                    RaiseEvent OnDisconnected(newEventArgs)
                    bConn = False
                    ns.Close()
                    m_sHost.Close()

                    Return
                End Try
            End If
            System.Threading.Thread.Sleep(50)
        Loop
        ' Reached only after Disconnect clears ContinueProcess; the socket stays open because
        ' Disconnect still sends on it.
        If Not ns Is Nothing Then ns.Close()

    End Sub

    ''' <summary>
    ''' Completes the BeginDisconnect started by Disconnect; because reuse was False, the socket is
    ''' not reused and the next Connect creates a new one.
    ''' </summary>
    Private Sub WhenDisconnected(ByVal ar As IAsyncResult)
        Dim newEventArgs As DisconnectedEventArgs = New _
            DisconnectedEventArgs()
        bConn = False
        newEventArgs.description = "ok"
        newEventArgs.statusCode = 0
        m_sHost.EndDisconnect(ar)
        RaiseEvent OnDisconnected(newEventArgs)
    End Sub

    ''' <summary>
    ''' Shared, so it reaches the socket only through AsyncState; a failed send is written to the
    ''' console and never raises OnError.
    ''' </summary>
    Private Shared Sub SendCallback(ByVal ar As IAsyncResult)
        Try

            ' Retrieve the socket from the state object.
            Dim handler As Socket = CType(ar.AsyncState, Socket)

            ' Complete sending the data to the remote device.
            Dim bytesSent As Integer = handler.EndSend(ar)
        Catch e As Exception
            Console.WriteLine(e.ToString())
        End Try
    End Sub

End Class
