''' <summary>
''' Wraps a UdpClient that is bound and read only while Active is True. Setting Active to True binds
''' a new client and starts a thread running read, which polls for datagrams and raises OnDataIn
''' when AcceptData is True. Send writes to RemoteHost and RemotePort and reports problems through
''' OnError instead of throwing. The flags bActive and bAccept are shared by the caller's thread and
''' the reader thread, and both events are raised on the reader thread.
''' </summary>
Public Class vPadUDP
    Private oUdpClient As New System.Net.Sockets.UdpClient
    Private sRemoteHost As String = ""
    ''' <summary>
    ''' -1 means unset: Send needs a port above -1 and a non-empty RemoteHost.
    ''' </summary>
    Private iRemotePort As Integer = -1
    Private sLocalHost As String
    Private iLocalPort As Integer
    ''' <summary>
    ''' False at start, so no OnDataIn is raised until AcceptData is set to True.
    ''' </summary>
    Private bAccept As Boolean = False
    Private bActive As Boolean = False
    Private bUseConn As Boolean
    Private ReaderThread As System.Threading.Thread


    Public Class ErrorEventArgs
        Public errorCode As Integer
        Public description As String
    End Class

    Public Class DataInEventArgs
        Public Datagram As String
        Public DatagramB As Byte()
        Public SourceAddress As String
        Public SourcePort As Integer
    End Class

    Public Delegate Sub OnErrorEventHandler(ByVal e As ErrorEventArgs)
    Public Delegate Sub OnDataInEventHandler(ByVal e As DataInEventArgs)

    Public Property LocalHost() As String
        Get
            Return sLocalHost
        End Get
        Set(ByVal Value As String)
            sLocalHost = Value
        End Set
    End Property

    Public Property LocalPort() As Integer
        Get
            Return iLocalPort
        End Get
        Set(ByVal Value As Integer)
            iLocalPort = Value
        End Set
    End Property

    Public Property RemoteHost() As String
        Get
            Return sRemoteHost
        End Get
        Set(ByVal Value As String)
            sRemoteHost = Value
        End Set
    End Property

    Public Property RemotePort() As Integer
        Get
            Return iRemotePort
        End Get
        Set(ByVal Value As Integer)
            iRemotePort = Value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return bActive
        End Get
        Set(ByVal Value As Boolean)
            bActive = Value

            ' Each assignment of True binds a new client to LocalHost (any address when empty) and
            ' LocalPort and starts a reader thread. False makes the reader leave its loop and joins
            ' it, so it must not be set from an OnDataIn or OnError handler.
            If bActive Then
                oUdpClient.Close()
                ' When LocalHost is set, only the first address DNS returns for it is used, and a
                ' LocalPort of 0 lets the system choose the port. If binding throws, the exception
                ' reaches the caller after bActive is already True and the old client has been
                ' closed.
                oUdpClient = New System.Net.Sockets.UdpClient(New System.Net.IPEndPoint(If(sLocalHost = "", System.Net.IPAddress.Any, System.Net.Dns.GetHostAddresses(sLocalHost)(0)), iLocalPort))
                ReaderThread = New System.Threading.Thread(AddressOf Me.read)
                ReaderThread.Start()
            Else
                If Not ReaderThread Is Nothing Then
                    If ReaderThread.IsAlive Then ReaderThread.Join()
                End If
            End If
        End Set
    End Property

    Public Property AcceptData() As Boolean
        Get
            Return bAccept
        End Get
        Set(ByVal Value As Boolean)
            bAccept = Value
        End Set
    End Property

    ''' <summary>
    ''' Acts only on "UseConnection=&lt;value&gt;" and ignores other keys. For example,
    ''' "UseConnection=True" sets bUseConn to True, while "UseConnection" with no value fails at
    ''' split(1) and sets it to False. The result is always empty.
    ''' </summary>
    Public Function Config(ByVal ConfigurationString As String) As String
        Dim split As String()
        Try
            split = ConfigurationString.Split("="c)
            Select Case split(0)
                Case "UseConnection"
                    bUseConn = CBool(split(1))
            End Select
        Catch ex As Exception
            bUseConn = False
        End Try

        Config = ""
    End Function

    ''' <summary>
    ''' Does nothing while inactive. errorCode 2 means the host or port is not set, and errorCode 1
    ''' carries the exception text, for example when the host cannot be resolved.
    ''' </summary>
    Public Sub Send(ByVal Text As String)
        If Me.Active Then
            Try
                Dim data As Byte() = System.Text.Encoding.ASCII.GetBytes(Text)
                If Not sRemoteHost = "" And iRemotePort > -1 Then
                    oUdpClient.Send(data, data.Length, sRemoteHost, iRemotePort)
                Else
                    Dim e As ErrorEventArgs = New ErrorEventArgs
                    e.errorCode = 2
                    e.description = "Remote Port and/or Host not set"
                    RaiseEvent OnError(e)
                End If
            Catch ex As Exception
                Dim e As ErrorEventArgs = New ErrorEventArgs
                e.errorCode = 1
                e.description = ex.ToString()
                RaiseEvent OnError(e)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Follows the same rules as the text overload, but the bytes are sent unchanged, with no ASCII
    ''' step.
    ''' </summary>
    Public Sub Send(ByVal Text As Byte())
        If Me.Active Then
            Try
                Dim data As Byte() = Text
                If Not sRemoteHost = "" And iRemotePort > -1 Then
                    oUdpClient.Send(data, data.Length, sRemoteHost, iRemotePort)
                Else
                    Dim e As ErrorEventArgs = New ErrorEventArgs
                    e.errorCode = 2
                    e.description = "Remote Port and/or Host not set"
                    RaiseEvent OnError(e)
                End If
            Catch ex As Exception
                Dim e As ErrorEventArgs = New ErrorEventArgs
                e.errorCode = 1
                e.description = ex.ToString()
                RaiseEvent OnError(e)
            End Try

        End If
    End Sub

    Public Event OnError As OnErrorEventHandler
    Public Event OnDataIn As OnDataInEventHandler


    ''' <summary>
    ''' Loops while bActive, sleeping 50 ms when nothing is queued, and each Receive takes one
    ''' datagram. Socket and IO errors during a receive are ignored; any other exception raises
    ''' OnError and ends the thread.
    ''' </summary>
    Private Sub read()
        Dim iStream As System.Net.Sockets.NetworkStream
        While bActive
            Try
                If oUdpClient.Available > 0 Then
                    Try
                        ' Sized one byte above ReceiveBufferSize, because New Byte(n) {} holds n +
                        ' 1 elements.
                        Dim myBuffer As Byte() = New Byte(oUdpClient.Client.ReceiveBufferSize) {}
                        Dim iBytesRead As Integer = oUdpClient.Client.Receive(myBuffer, 0, oUdpClient.Client.ReceiveBufferSize, System.Net.Sockets.SocketFlags.None)
                        If (iBytesRead > 0) Then
                            Dim DatagramIn As String = System.Text.Encoding.ASCII.GetString(myBuffer, 0, iBytesRead)
                            ' Datagrams that arrive while AcceptData is False are read and then
                            ' dropped, not kept for later.
                            If Not DatagramIn = "" And bAccept = True Then
                                Dim e As DataInEventArgs = New DataInEventArgs
                                e.Datagram = DatagramIn
                                ' DatagramB holds the bytes of the datagram received.
                                e.DatagramB = System.Text.Encoding.ASCII.GetBytes(DatagramIn)
                                ' Filled from the configured RemoteHost and RemotePort, not from
                                ' the sender of the datagram.
                                e.SourceAddress = sRemoteHost
                                e.SourcePort = iRemotePort
                                RaiseEvent OnDataIn(e)
                            End If
                        End If
                    Catch ioEx As System.IO.IOException
                    Catch msgEx As System.Net.Sockets.SocketException
                    End Try
                Else
                    Threading.Thread.Sleep(50)
                End If
            Catch ex As Exception
                Dim e As ErrorEventArgs = New ErrorEventArgs
                e.errorCode = 1
                e.description = ex.ToString()
                RaiseEvent OnError(e)
                Exit While
            End Try
        End While

        Try
            iStream.Close()
        Catch dcEx As System.Exception

        End Try
    End Sub
End Class
