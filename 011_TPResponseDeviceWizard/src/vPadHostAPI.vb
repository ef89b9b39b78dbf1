#Region "Imports"
Imports System
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Text
Imports Microsoft.VisualBasic
#End Region

''' <summary>
''' Runs a multi-client TCP server: it accepts connections on a configurable port, gives each one a
''' handler thread that polls for incoming text, and reports activity through events. StartListening
''' binds a fresh socket and starts two threads. Listen posts BeginAccept and waits on the shared
''' allDone event until AcceptCallback signals it. Reclaim sweeps ClientSockets every 200 ms and
''' drops handlers whose threads have ended. AcceptCallback gives each connection an id, reusing ids
''' from oFreedConnIds before advancing iCounter, then starts a ClientHandler whose Process loop
''' raises OnDataIn, sends a ping text, and stops on the disconnect marker or on an error. All
''' outgoing text goes through the shared Send, which encodes it as ASCII and sends it
''' asynchronously.
''' </summary>
Public Class vPadHostAPI
#Region "Class State Object"
  ''' <summary>
  ''' Holds the socket, buffer and accumulated text for one asynchronous receive handled by
  ''' ReadCallback. Because VB array bounds are upper bounds, buffer(BufferSize) has 1025 bytes.
  ''' </summary>
  Private Class StateObject
    ' Client socket.
    Public workSocket As Socket = Nothing
    ' Size of receive buffer.
    Public Const BufferSize As Integer = 1024
    ' Receive buffer.
    Public buffer(BufferSize) As Byte

    ' Received data string.
    Public sb As New StringBuilder
  End Class
#End Region

#Region "Properties"
#Region "Shared Fields"
  Private Shared data As String = Nothing
  ''' <summary>
  ''' Shared by every instance. Listen resets it and waits on it, while AcceptCallback and
  ''' StopListening set it to let the accept loop go round again.
  ''' </summary>
  Private Shared allDone As New ManualResetEvent(False)
  ''' <summary>
  ''' Holds the byte length of the most recent send only, not a running total. Sending "abc" and
  ''' then "de" leaves 2. Because it is shared, sends from all instances overwrite it.
  ''' </summary>
  Private Shared LBytesSent As Integer = 0
  ''' <summary>
  ''' Shared linger flag. The ClientHandler constructor reads it for each new socket, and the Linger
  ''' property writes it.
  ''' </summary>
  Private Shared bLinger As Boolean = True
#End Region

#Region "Private Fields"
  Private m_sHost As Socket
  Private m_oHostEntry As IPHostEntry
  Private m_oIPAddress As IPAddress
  Private m_oIPEndPoint As IPEndPoint
  Private m_iPort As Integer
  Private m_bIsListening As Boolean
  Private m_iBackL As Integer
  Private ThreadListener As Thread
  Private m_bWork As Boolean = False
  ''' <summary>
  ''' Holds ClientHandler objects. AcceptCallback adds to it and Reclaim removes from it, both under
  ''' SyncLock on this list.
  ''' </summary>
  Private ClientSockets As New ArrayList
  Private ContinueReclaim As Boolean = True
  Private ThreadReclaim As Thread
  Private bSingleLineMode As Boolean = False
  Private sEOL As String = vbCrLf
  Private bEnabled As Boolean = True
  Private bKeepAlive As Boolean = False
  ''' <summary>
  ''' Owns one accepted socket and the thread that polls it. It reports back to its owner through
  ''' the Fire methods and returns its id to oFreedConnIds when it ends.
  ''' </summary>
  Private Class ClientHandler
    Public ClientSocket As Socket
    Public ContinueProcess As Boolean = False
    Public ClientThread As Thread
    Public sClass As vPadHostAPI
    Public iConnID As Integer
    ''' <summary>
    ''' Set once this handler has raised its own disconnect or error events and freed its id, so
    ''' Reclaim does not report the connection a second time.
    ''' </summary>
    Public disCon As Boolean
    Public PingText As String = ""
    Private dtLastRead As Date
    ''' <summary>
    ''' Ping and timeout checks stay off until the first incoming chunk contains the ping marker.
    ''' </summary>
    Private bDoPrivatePing As Boolean = False
    ''' <summary>
    ''' After 5 s with no data, PingText is sent once. After 10 s with no data, the connection is
    ''' treated as dead.
    ''' </summary>
    Private tsAliveTimer As TimeSpan = TimeSpan.FromSeconds(5)
    Private tsAliveTimeOut As TimeSpan = TimeSpan.FromSeconds(10)
    Private bWaitingForPing As Boolean = False

    ''' <summary>
    ''' Applies the current shared linger flag with a 10 s linger time to the accepted socket.
    ''' </summary>
    Public Sub New(ByRef Sock As Socket, ByRef you As vPadHostAPI, ByVal iCID As Integer)
      sClass = you
      ClientSocket = Sock
      ClientSocket.LingerState = New LingerOption(vPadHostAPI.bLinger, 10)
      iConnID = iCID
      disCon = False
    End Sub
    Public Sub Start()
      ContinueProcess = True
      ClientThread = New Thread(AddressOf Process)
      ClientThread.Start()
    End Sub
    ''' <summary>
    ''' Polls every 50 ms instead of blocking, so ContinueProcess is checked regularly. Every way
    ''' out of the loop ends by closing the stream and the socket.
    ''' </summary>
    Public Sub Process()
      Dim newLine As Byte()
      Dim LineIn As String = ""
      Dim NS As NetworkStream = Nothing
      If Not ClientSocket Is Nothing Then
        ' Sets a short receive timeout, although reads only happen after DataAvailable reports
        ' pending bytes.
        ClientSocket.ReceiveTimeout = 100
        While ContinueProcess
          ' Allocates ReceiveBufferSize + 1 bytes because of VB upper-bound sizing. A read fills
          ' at most ReceiveBufferSize of them.
          newLine = New [Byte](ClientSocket.ReceiveBufferSize) {}
          ' The stream is made inside the Try: on a socket that is no longer connected it throws,
          ' and the IOException branch ends the connection.
          Try
            ' The False argument means the stream does not own the socket, so the socket is closed
            ' separately when the loop ends.
            NS = New NetworkStream(ClientSocket, False)
            If NS.DataAvailable Then
              ' Any arrival resets the silence clock that drives the ping and timeout checks.
              dtLastRead = Now
              bWaitingForPing = False
              Dim iread As Integer = NS.Read(newLine, 0, ClientSocket.ReceiveBufferSize)
              If (iread > 0) Then
                ' ASCII decoding turns any byte above 127 into '?'.
                LineIn = Encoding.ASCII.GetString(newLine, 0, iread)
                If Not LineIn = Nothing Then
                  ' The marker is exactly 26 characters long and is only recognised at the very
                  ' start of a chunk.
                  If LineIn.Length >= 26 Then
                    If LineIn.Substring(0, 26) = "#?$%Command:Disconnect%$?#" Then
                      Me.disCon = True
                      Dim disconnected As vPadHostAPI.DisconnectedEventArgs = New vPadHostAPI.DisconnectedEventArgs
                      disconnected.connectionId = Me.iConnID
                      disconnected.description = "OK"
                      disconnected.statusCode = 0
                      sClass.FireOnDisconnectedEvent(disconnected)
                      ' Returns the id to the pool so the next accepted connection can reuse it.
                      sClass.oFreedConnIds.Add(Me.iConnID)
                      Exit While
                    End If
                  End If
                  ' The first chunk that contains the ping marker passes through unchanged and
                  ' turns ping mode on. In later chunks, the text from the marker through the next
                  ' "_]" is cut out. For "abvp2PI_|x_]cd", InStr gives 3, Left takes "ab", the
                  ' closing "_]" is found at 1-based position 11, and Substring(12) gives "cd", so
                  ' the result is "abcd".
                  If LineIn.Length > 7 Then
                    If LineIn.Contains("vp2PI_|") Then
                      If Not bDoPrivatePing Then
                        bDoPrivatePing = True
                      Else
                        Dim iStart As Integer = InStr(LineIn, "vp2PI_|")
                        LineIn = Left(LineIn, iStart - 1) + LineIn.Substring(InStr(iStart, LineIn, "_]") + 1)
                      End If
                    End If
                  End If
                End If
                Console.WriteLine(LineIn)

                Dim DataInE As vPadHostAPI.DataInEventArgs = New vPadHostAPI.DataInEventArgs
                DataInE.connectionId = Me.iConnID
                DataInE.text = LineIn
                ' Builds textB from the text after any ping span was removed, so the bytes match
                ' text rather than the raw read.
                DataInE.textB = Encoding.ASCII.GetBytes(LineIn)
                sClass.FireOnDataInEvent(DataInE)
              End If
            Else
              Try
                ' A zero-length write acts as a liveness probe. If the connection is gone, it
                ' throws and control goes to the disconnect path below.
                NS.Write(Encoding.ASCII.GetBytes(""), 0, Encoding.ASCII.GetBytes("").Length)
                If bDoPrivatePing Then
                  ' Throws on purpose to reuse the catch path. If the last read was at 12:00:00, a
                  ' ping goes out after 12:00:05 and the timeout fires after 12:00:10.
                  If dtLastRead + tsAliveTimeOut < Now Then
                    Throw New Exception("TimeOut")
                  Else
                    If dtLastRead + tsAliveTimer < Now And Not bWaitingForPing Then
                      bWaitingForPing = True
                      ' bWaitingForPing stops the ping from being resent on every 50 ms pass until
                      ' data comes in. The length uses characters, which equals the ASCII byte
                      ' count.
                      ClientSocket.Send(Encoding.ASCII.GetBytes(PingText), PingText.Length, SocketFlags.None)
                    End If
                  End If
                End If
              Catch E As Exception
                ' Tries to tell the peer the connection is ending. Any failure is ignored because
                ' the connection is being dropped anyway.
                Try
                  vPadHostAPI.Send(ClientSocket, "#?$%Command:Disconnect%$?#")
                Catch
                End Try
                Me.disCon = True
                Dim errorEA As vPadHostAPI.ErrorEventArgs = New vPadHostAPI.ErrorEventArgs
                errorEA.connectionId = Me.iConnID
                errorEA.description = "Abrupt disconnection"
                errorEA.errorCode = -1
                sClass.FireOnErrorEvent(errorEA)
                Dim disconnected As vPadHostAPI.DisconnectedEventArgs = New vPadHostAPI.DisconnectedEventArgs
                disconnected.connectionId = Me.iConnID
                disconnected.description = "OK"
                disconnected.statusCode = 0
                sClass.FireOnDisconnectedEvent(disconnected)
                sClass.oFreedConnIds.Add(Me.iConnID)
                Exit While
              End Try
            End If
          Catch ex As System.IO.IOException
            ' This path raises OnError but not OnDisconnected. It sets disCon, so Reclaim will not
            ' raise OnDisconnected for this id either.
            Me.disCon = True
            Dim errorEA As vPadHostAPI.ErrorEventArgs = New vPadHostAPI.ErrorEventArgs
            errorEA.connectionId = Me.iConnID
            errorEA.description = "Abrupt disconnection"
            errorEA.errorCode = -1
            sClass.FireOnErrorEvent(errorEA)
            sClass.oFreedConnIds.Add(Me.iConnID)
            Exit While
          Catch excpt As SocketException
            Me.disCon = True
            Dim errorEA As vPadHostAPI.ErrorEventArgs = New vPadHostAPI.ErrorEventArgs
            errorEA.connectionId = Me.iConnID
            errorEA.description = "Abrupt disconnection"
            errorEA.errorCode = -1
            sClass.FireOnErrorEvent(errorEA)
            Dim disconnected As vPadHostAPI.DisconnectedEventArgs = New vPadHostAPI.DisconnectedEventArgs
            disconnected.connectionId = Me.iConnID
            disconnected.description = "OK"
            disconnected.statusCode = 0
            sClass.FireOnDisconnectedEvent(disconnected)
            sClass.oFreedConnIds.Add(Me.iConnID)
            Exit While
          End Try

          ' Sets the polling period that the ping and timeout thresholds are measured against.
          Thread.Sleep(50)
        End While
        If Not NS Is Nothing Then NS.Close()
        ClientSocket.Close()
      End If
    End Sub

    ''' <summary>
    ''' Clears the loop flag, sends the marker, and then blocks until the handler thread finishes
    ''' its current pass.
    ''' </summary>
    Public Sub StopSock()
      ContinueProcess = False
      vPadHostAPI.Send(ClientSocket, "#?$%Command:Disconnect%$?#")
      If Not ClientThread Is Nothing AndAlso ClientThread.IsAlive Then
        ClientThread.Join()
      End If
    End Sub

    Public ReadOnly Property Alive() As Boolean
      Get
        If Not ClientThread Is Nothing AndAlso ClientThread.IsAlive Then
          Return True
        End If
        Return False
      End Get
    End Property
  End Class
  ''' <summary>
  ''' Next unused connection id. It starts at 1 and only advances when no freed id is available.
  ''' </summary>
  Private iCounter As Integer
  ''' <summary>
  ''' Pool of released ids, reused first-in first-out. If ids 1, 2 and 3 are active and 2 drops, the
  ''' next connection gets 2 and iCounter stays at 4.
  ''' </summary>
  Protected oFreedConnIds As ArrayList
#End Region

#Region "Sub E Sub"

  ''' <summary>
  ''' Only stored. Nothing in the receive path reads it.
  ''' </summary>
  Public Property AcceptData() As Boolean
    Get
      Return bEnabled
    End Get
    Set(ByVal blnNewValue As Boolean)
      bEnabled = blnNewValue
    End Set
  End Property

  Public ReadOnly Property BytesSent() As Integer
    Get
      Return LBytesSent
    End Get
  End Property
  ''' <summary>
  ''' The getter returns Connected for the matching handler, or the default False when no id
  ''' matches. Setting False sends the marker and then disconnects. Setting True has no effect.
  ''' </summary>
  Default Public Property Item(ByVal connectionId As Integer) As Boolean
    Get
      Dim ConnectionNumber As Integer = 0
      For ConnectionNumber = 0 To Me.ClientSockets.Count - 1
        Dim ch As ClientHandler = CType(Me.ClientSockets(ConnectionNumber), ClientHandler)
        If ch.iConnID = connectionId Then
          Return ch.ClientSocket.Connected
        End If
      Next
    End Get
    Set(ByVal value As Boolean)
      If value = False Then
        Dim ConnectionNumber As Integer = 0
        For ConnectionNumber = 0 To Me.ClientSockets.Count - 1
          Dim ch As ClientHandler = CType(Me.ClientSockets(ConnectionNumber), ClientHandler)
          If ch.iConnID = connectionId Then
            vPadHostAPI.Send(ch.ClientSocket, "#?$%Command:Disconnect%$?#")
            ch.ClientSocket.Disconnect(False)
            Exit Property
          End If
        Next
      End If
    End Set
  End Property
  ''' <summary>
  ''' Only takes effect the next time StartListening binds a socket.
  ''' </summary>
  Public Property ConnectionBacklog() As Integer
    Get
      Return m_iBackL
    End Get
    Set(ByVal backlog As Integer)
      m_iBackL = backlog
    End Set
  End Property
  ''' <summary>
  ''' Also counts handlers whose threads have ended but that Reclaim has not yet removed.
  ''' </summary>
  Public ReadOnly Property ConnectionCount() As Integer
    Get
      Return ClientSockets.Count
    End Get
  End Property
  Public WriteOnly Property DataToSend(ByVal connectionId As Integer) As String
    Set(ByVal value As String)
      Send(connectionId, value)
    End Set
  End Property
  ''' <summary>
  ''' The bytes are decoded as ASCII and re-encoded when sent, so any byte above 127 goes out as
  ''' '?'.
  ''' </summary>
  Public WriteOnly Property DataToSendB(ByVal connectionId As Integer) As Byte()
    Set(ByVal value As Byte())
      Send(connectionId, Encoding.ASCII.GetString(value))
    End Set
  End Property
  ''' <summary>
  ''' The index is ignored, so one value applies to all connections. SendLine appends vbCrLf rather
  ''' than this value.
  ''' </summary>
  Public Property EOL(ByVal index As Integer) As String
    Get
      Return sEOL
    End Get
    Set(ByVal strNewValue As String)
      sEOL = strNewValue
    End Set
  End Property
  Public Property EOLB(ByVal index As Integer) As Byte()
    Get
      Return Encoding.ASCII.GetBytes(sEOL)
    End Get
    Set(ByVal bytNewValue As Byte())
      sEOL = Encoding.ASCII.GetString(bytNewValue)
    End Set
  End Property
  ''' <summary>
  ''' Only stored. No socket option is set from it.
  ''' </summary>
  Public Property KeepAlive() As Boolean
    Get
      Return bKeepAlive
    End Get
    Set(ByVal blnNewValue As Boolean)
      bKeepAlive = blnNewValue
    End Set
  End Property
  ''' <summary>
  ''' Updates the shared flag and reapplies it, with a 10 s linger time, to every socket currently
  ''' in the list.
  ''' </summary>
  Public Property Linger() As Boolean
    Get
      Return bLinger
    End Get
    Set(ByVal blnNewValue As Boolean)
      bLinger = blnNewValue
      Dim ConnectionNumber As Integer = 0
      For ConnectionNumber = 0 To Me.ClientSockets.Count - 1
        Dim ch As ClientHandler = CType(Me.ClientSockets(ConnectionNumber), ClientHandler)
        ch.ClientSocket.LingerState = New LingerOption(blnNewValue, 10)
      Next
    End Set
  End Property
  Public Property Listening() As Boolean
    Get
      Return m_bIsListening
    End Get
    Set(ByVal value As Boolean)
      If value = True Then
        StartListening(m_iBackL)
      Else
        StopListening()
      End If
    End Set
  End Property
  ''' <summary>
  ''' Returns the first unicast address of the first interface that has a gateway, which may be an
  ''' IPv6 address. It falls back to the address resolved for the host name.
  ''' </summary>
  Public ReadOnly Property LocalAddress() As String
    Get
      Dim iface As NetworkInformation.NetworkInterface
      For Each iface In NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        If iface.GetIPProperties.GatewayAddresses.Count > 0 Then
          Return iface.GetIPProperties.UnicastAddresses(0).Address.ToString
        End If
      Next
      Return m_oIPAddress.ToString
    End Get
  End Property
  Public ReadOnly Property LocalHost() As String
    Get
      Return Dns.GetHostName()
    End Get
  End Property
  ''' <summary>
  ''' Changing the port while listening stops and restarts the listener, which also drops all
  ''' current clients.
  ''' </summary>
  Public Property LocalPort() As Integer
    Get
      Return m_iPort
    End Get
    Set(ByVal newValue As Integer)
      Dim wasListening As Boolean = m_bIsListening
      If m_bIsListening Then
        StopListening()
      End If
      m_iPort = newValue
      If wasListening Then
        StartListening(m_iBackL)
      End If
    End Set
  End Property
  Public ReadOnly Property RemoteHost(ByVal connectionId As Integer) As String
    Get
      Dim ConnectionNumber As Integer = 0
      For ConnectionNumber = 0 To Me.ClientSockets.Count - 1
        Dim ch As ClientHandler = CType(Me.ClientSockets(ConnectionNumber), ClientHandler)
        If ch.iConnID = connectionId Then
          Dim remoteEP As String = ch.ClientSocket.RemoteEndPoint.ToString
          Return remoteEP.Substring(0, remoteEP.IndexOf(":"))
        End If
      Next
      Return ""
    End Get

  End Property
  Public ReadOnly Property RemotePort(ByVal connectionId As Integer) As Integer
    Get
      Dim ConnectionNumber As Integer = 0
      For ConnectionNumber = 0 To Me.ClientSockets.Count - 1
        Dim ch As ClientHandler = CType(Me.ClientSockets(ConnectionNumber), ClientHandler)
        If ch.iConnID = connectionId Then
          Dim remoteEP As String = ch.ClientSocket.RemoteEndPoint.ToString
          remoteEP = remoteEP.Substring(remoteEP.IndexOf(":") + 1)
          Return Integer.Parse(remoteEP)
        End If
      Next
      Return 0
    End Get
  End Property
  ''' <summary>
  ''' Only stored. Incoming text is not split into lines.
  ''' </summary>
  Public Property SingleLineMode() As Boolean
    Get
      Return bSingleLineMode
    End Get
    Set(ByVal blnNewValue As Boolean)
      bSingleLineMode = blnNewValue
    End Set
  End Property

#End Region
#End Region

#Region "Public Methods"
  Public Function Config(ByVal ConfigurationString As String) As String
    Return ""
  End Function
  ''' <summary>
  ''' Sends the marker asynchronously, then shuts down and closes the socket. The handler's next
  ''' poll then throws and ends its thread.
  ''' </summary>
  Public Sub Disconnect(ByVal ConnectionId As Integer)
    Dim ConnectionNumber As Integer = 0
    For ConnectionNumber = 0 To Me.ClientSockets.Count - 1
      Dim ch As ClientHandler = CType(Me.ClientSockets(ConnectionNumber), ClientHandler)
      If ch.iConnID = ConnectionId Then
        vPadHostAPI.Send(ch.ClientSocket, "#?$%Command:Disconnect%$?#")
        ch.ClientSocket.Disconnect(False)
        ch.ClientSocket.Close()
        ' The handler's thread frees the id once, when it meets the closed socket.
        Exit Sub
      End If
    Next
  End Sub
  ''' <summary>
  ''' Only blocks the calling thread for 200 ms.
  ''' </summary>
  Public Sub DoEvents()
    Thread.Sleep(200)
  End Sub
  ''' <summary>
  ''' Sets the text that handler sends after 5 s of silence, once ping mode is on. Unknown ids are
  ''' ignored.
  ''' </summary>
  Public Sub SetPingText(ByVal connectionID As Integer, ByVal data As String)
    Dim ConnectionNumber As Integer = 0
    For ConnectionNumber = 0 To Me.ClientSockets.Count - 1
      Dim ch As ClientHandler = CType(Me.ClientSockets(ConnectionNumber), ClientHandler)
      If ch.iConnID = connectionID Then
        ch.PingText = data
        Exit Sub
      End If
    Next
  End Sub
  ''' <summary>
  ''' The bytes are turned into an ASCII string and then encoded again by the shared Send.
  ''' </summary>
  Public Sub Send(ByVal connectionId As Integer, ByVal data As Byte())
    Dim ConnectionNumber As Integer = 0
    For ConnectionNumber = 0 To Me.ClientSockets.Count - 1
      Dim ch As ClientHandler = CType(Me.ClientSockets(ConnectionNumber), ClientHandler)
      If ch.iConnID = connectionId Then
        vPadHostAPI.Send(ch.ClientSocket, Encoding.ASCII.GetString(data))
        Return
      End If
    Next
  End Sub
  Public Sub Send(ByVal connectionId As Integer, ByVal data As String)
    Dim ConnectionNumber As Integer = 0
    For ConnectionNumber = 0 To Me.ClientSockets.Count - 1
      Dim ch As ClientHandler = CType(Me.ClientSockets(ConnectionNumber), ClientHandler)
      If ch.iConnID = connectionId Then
        vPadHostAPI.Send(ch.ClientSocket, data)
        Return
      End If
    Next
  End Sub
  ''' <summary>
  ''' Always appends vbCrLf, whatever EOL holds.
  ''' </summary>
  Public Sub SendLine(ByVal connectionId As Integer, ByVal data As String)
    Send(connectionId, data & vbCrLf)
  End Sub
  ''' <summary>
  ''' Stops the listener first, so the Reclaim thread has ended and cannot change the list during
  ''' this loop. The loop runs backwards so RemoveAt does not shift entries it has not visited yet.
  ''' OnDisconnected is raised for every handler in the list.
  ''' </summary>
  Public Sub Shutdown()
    StopListening()
    Dim count As Integer
    For count = Me.ClientSockets.Count - 1 To 0 Step -1
      Dim ch As ClientHandler = CType(Me.ClientSockets(count), ClientHandler)
      If ch.Alive Then
        ch.StopSock()
      End If
      ch.disCon = True
      Dim d As DisconnectedEventArgs = New DisconnectedEventArgs
      d.connectionId = ch.iConnID
      d.description = "OK"
      d.statusCode = 0
      RaiseEvent OnDisconnected(d)
      Me.oFreedConnIds.Add(ch.iConnID)
      ClientSockets.RemoveAt(count)
    Next
    ' Discards the ids just added above and restarts numbering at 1 for the next listening
    ' session.
    Me.oFreedConnIds = New ArrayList
    iCounter = 1
    Try
      ' Failures are ignored, since the listening socket may already be closed by StopListening.
      m_sHost.Shutdown(SocketShutdown.Both)
    Catch ex As Exception

    End Try

  End Sub
#End Region

#Region "Events"
  Public Event OnConnected(ByVal e As ConnectedEventArgs)
  Public Event OnConnectionRequest(ByVal e As ConnectionRequestEventArgs)
  Public Event OnDataIn(ByVal e As DataInEventArgs)
  Public Event OnDisconnected(ByVal e As DisconnectedEventArgs)
  Public Event OnError(ByVal e As ErrorEventArgs)
  Public Event OnReadyToSend(ByVal e As ReadyToSendEventArgs)
#End Region

#Region "EventHandlingClasses"
  'EventHandlingClasses
  Public Class ConnectedEventArgs
    Public connectionId As Integer
    Public statusCode As Integer = 0
    Public description As String = "OK"
  End Class
  ''' <summary>
  ''' Accept defaults to True.
  ''' </summary>
  Public Class ConnectionRequestEventArgs
    Private bAccept As Boolean = True
    Public Property Accept() As Boolean
      Get
        Return bAccept
      End Get
      Set(ByVal blnNewValue As Boolean)
        bAccept = blnNewValue
      End Set
    End Property
  End Class
  Public Class DataInEventArgs
    Public connectionId As Integer
    Public text As String
    Public textB As Byte()
    ''' <summary>
    ''' Defaults to True. Process never changes it.
    ''' </summary>
    Public EOL As Boolean = True
  End Class
  Public Class DisconnectedEventArgs
    Public connectionId As Integer
    Public statusCode As Integer
    Public description As String
  End Class
  Public Class ErrorEventArgs
    Public errorCode As Integer
    Public description As String
    Public connectionId As Integer
  End Class
  Public Class ReadyToSendEventArgs
    Public connectionId As Integer
  End Class
#End Region

#Region "Setting up Socket"
  ''' <summary>
  ''' Returns False if already listening. Otherwise it disconnects existing clients, closes the old
  ''' socket, and binds a new one on IPAddress.Any. On an exception it shows the error and returns
  ''' the default False.
  ''' </summary>
  Private Function StartListening(ByVal BackLog As Integer) As Boolean
    If Not m_bIsListening Then
      Try
        Dim count As Integer
        Try
          For count = 0 To Me.ClientSockets.Count - 1
            Dim ch As ClientHandler = CType(Me.ClientSockets(count), ClientHandler)
            If ch.Alive Then
              Me.Disconnect(ch.iConnID)
            End If
          Next
          Me.ClientSockets = New ArrayList
        Catch ex As Exception
        End Try
        Try
          m_sHost.Disconnect(False)
        Catch ex As Exception
        End Try
        m_sHost.Close()
        ' Refreshes the address that LocalAddress falls back to. Binding still uses IPAddress.Any.
        m_oHostEntry = Dns.GetHostEntry(Dns.GetHostName())
        m_oIPAddress = m_oHostEntry.AddressList(0)
        m_oIPEndPoint = New IPEndPoint(IPAddress.Any, m_iPort)
        m_sHost = New Socket(m_oIPEndPoint.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
        ' Allows other sockets to bind the same port.
        m_sHost.ExclusiveAddressUse = False
        m_sHost.Bind(m_oIPEndPoint)
        m_sHost.Listen(BackLog)
        m_iBackL = BackLog
        m_bIsListening = True
        m_bWork = True
        ContinueReclaim = True
        ' Reclaim is started before the accept loop, so it is already running when the first
        ' connection is added.
        ThreadReclaim = New Thread(AddressOf Reclaim)
        ThreadReclaim.Start()
        ThreadListener = New Thread(AddressOf Listen)
        ThreadListener.Start()
        Return True
      Catch e As Exception
        MsgBox(e.ToString)
      End Try
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Runs on a thread-pool thread. Setting allDone first lets Listen post the next accept while
  ''' this connection is being set up.
  ''' </summary>
  Private Sub AcceptCallback(ByVal ar As IAsyncResult)
    Dim iCID As Integer
    Try
      allDone.Set()

      If Me.m_bIsListening Then
        iCID = Me.iCounter
        Dim bIncrementCounter As Boolean = False
        Dim listener As Socket = CType(ar.AsyncState, Socket)
        Dim handler As Socket = listener.EndAccept(ar)
        ' Takes the oldest freed id before minting a new one from iCounter.
        If oFreedConnIds.Count > 0 Then
          bIncrementCounter = False
          iCID = CInt(oFreedConnIds.Item(0))
          oFreedConnIds.RemoveAt(0)
        Else
          bIncrementCounter = True
        End If
        Dim cH As New ClientHandler(handler, Me, iCID)
        ' The reclaim thread removes from the same list.
        SyncLock ClientSockets
          ClientSockets.Add(cH)
        End SyncLock
        ' The handler thread is started before OnConnected is raised, so OnDataIn for this id can
        ' arrive first.
        cH.Start()
        Dim c As ConnectedEventArgs = New ConnectedEventArgs
        c.connectionId = iCID
        c.description = "0K"
        c.statusCode = 0
        ' iCounter only advances when a fresh id was used.
        If bIncrementCounter Then
          iCounter = iCounter + 1
        End If
        RaiseEvent OnConnected(c)
      End If
    Catch ex As ObjectDisposedException
      'Do Nothing.... listener was closed
    Catch E As Exception
      Dim errorEA As vPadHostAPI.ErrorEventArgs = New vPadHostAPI.ErrorEventArgs
      errorEA.connectionId = iCID
      errorEA.description = "Error on connection"
      errorEA.errorCode = 1
      RaiseEvent OnError(errorEA)
    End Try
  End Sub
  ''' <summary>
  ''' Appends the received text to the state's builder and echoes everything accumulated so far back
  ''' to the sender.
  ''' </summary>
  Private Shared Sub ReadCallback(ByVal ar As IAsyncResult)
    Dim content As String = String.Empty
    Dim state As StateObject = CType(ar.AsyncState, StateObject)
    Dim handler As Socket = state.workSocket
    Dim bytesRead As Integer = handler.EndReceive(ar)
    If bytesRead > 0 Then
      state.sb.Append(Encoding.ASCII.GetString(state.buffer, 0, bytesRead))
      content = state.sb.ToString()
      Console.WriteLine(content)
      Send(handler, content)
    End If
  End Sub
  ''' <summary>
  ''' Records the byte length and starts an asynchronous send. It returns before the data has been
  ''' transmitted.
  ''' </summary>
  Private Shared Sub Send(ByVal handler As Socket, ByVal data As String)
    Dim byteData As Byte() = Encoding.ASCII.GetBytes(data)
    LBytesSent = byteData.Length
    handler.BeginSend(byteData, 0, byteData.Length, 0, AddressOf SendCallback, handler)
  End Sub
  ''' <summary>
  ''' Completes the send. Errors are only written to the console.
  ''' </summary>
  Private Shared Sub SendCallback(ByVal ar As IAsyncResult)
    Try
      Dim handler As Socket = CType(ar.AsyncState, Socket)
      Dim bytesSent As Integer = handler.EndSend(ar)

    Catch e As Exception
      Console.WriteLine(e.ToString())
    End Try
  End Sub
  ''' <summary>
  ''' m_bWork is cleared before the socket is closed and the event is set, so the woken accept loop
  ''' sees the flag and exits before Join returns.
  ''' </summary>
  Private Function StopListening() As Boolean
    If m_bIsListening Then
      m_bWork = False
      ' Closing the socket ends a pending accept, so the listening thread wakes and stops.
      m_sHost.Close()
      'signal listening thread
      allDone.Set()
      ThreadListener.Join()

      'threadmanager
      ContinueReclaim = False
      ThreadReclaim.Join()

      m_bIsListening = False
      Return True
    End If
    Return False
  End Function
  ''' <summary>
  ''' Scans backwards under the list lock so Remove does not skip entries. Handlers that ended
  ''' without setting disCon get OnDisconnected raised here and their ids freed.
  ''' </summary>
  Private Sub Reclaim()
    While ContinueReclaim
      Dim count As Integer
      SyncLock ClientSockets
        For count = Me.ClientSockets.Count - 1 To 0 Step -1
          Dim ch As ClientHandler = CType(Me.ClientSockets(count), ClientHandler)
          If Not ch.Alive Then
            If Not ch.disCon Then
              Dim d As DisconnectedEventArgs = New DisconnectedEventArgs
              d.connectionId = ch.iConnID
              d.description = "OK"
              d.statusCode = 0
              RaiseEvent OnDisconnected(d)
              Me.oFreedConnIds.Add(ch.iConnID)
            End If
            ClientSockets.Remove(ch)
          End If
        Next
      End SyncLock
      Thread.Sleep(200)
    End While
  End Sub
  ''' <summary>
  ''' These wrappers let ClientHandler raise the owner's events, since RaiseEvent only works inside
  ''' the declaring class. Events raised this way fire on the handler threads.
  ''' </summary>
  Private Sub FireOnDataInEvent(ByVal e As DataInEventArgs)
    RaiseEvent OnDataIn(e)
  End Sub
  Private Sub FireOnConnectedEvent(ByVal e As ConnectedEventArgs)
    RaiseEvent OnConnected(e)
  End Sub
  Private Sub FireOnConnectionRequestEvent(ByVal e As ConnectionRequestEventArgs)
    RaiseEvent OnConnectionRequest(e)
  End Sub
  Private Sub FireOnDisconnectedEvent(ByVal e As DisconnectedEventArgs)
    RaiseEvent OnDisconnected(e)
  End Sub
  Private Sub FireOnErrorEvent(ByVal e As ErrorEventArgs)
    RaiseEvent OnError(e)
  End Sub
  Private Sub FireOnReadyToSendEvent(ByVal e As ReadyToSendEventArgs)
    RaiseEvent OnReadyToSend(e)
  End Sub
#End Region

#Region "Thread Functions"
  ''' <summary>
  ''' Each pass resets allDone, posts one accept, and waits until a callback or StopListening sets
  ''' the event. If BeginAccept throws, for example on a closed socket, the loop ends silently.
  ''' </summary>
  Private Sub Listen()
    Dim bytes(1024) As Byte
    Try
      While m_bWork
        allDone.Reset()
        m_sHost.BeginAccept(AddressOf AcceptCallback, m_sHost)
        allDone.WaitOne()
      End While
    Catch E As Exception

    End Try

  End Sub

#End Region

#Region "New"
  ''' <summary>
  ''' Sets defaults of port 1001 and backlog 5 but does not listen until Listening is set to True.
  ''' The socket created here is closed and replaced by StartListening.
  ''' </summary>
  Public Sub New()
    'defaults
    bEnabled = True
    oFreedConnIds = New ArrayList
    ClientSockets = New ArrayList
    m_iBackL = 5
    iCounter = 1
    m_iPort = 1001
    'sets up instance wide listener
    m_oHostEntry = Dns.GetHostEntry(Dns.GetHostName)
    m_oIPAddress = m_oHostEntry.AddressList(0)
    m_oIPEndPoint = New IPEndPoint(m_oIPAddress, m_iPort)
    m_sHost = New Socket(m_oIPAddress.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
    m_sHost.ExclusiveAddressUse = False
  End Sub
#End Region

End Class
