' Stand-in for the response-device library (ResponsiveInnovations), the driver of the USB
' receivers that keypads answer through; no device can be had here. The receivers are those
' listed in the environment variable RI_RECEIVERS ("serial:type:channel" entries separated by
' ";"), else one RF receiver with serial 0A1B2C3D on channel 001. Channels and user areas written
' to it are kept (user areas are empty at first); polling and matching are recorded; keypad
' presses that the caller feeds to Press are raised as Response. Initialize is the library's own
' licence check: it knows no key.
Namespace ResponsiveInnovations

    Public Class ResponseEventArgs
        Inherits EventArgs
        Public Property SerialNumber As String
        Public Property DeviceId As String
        Public Property ControlNumber As String
        Public Property Response As String
    End Class

    Public Delegate Sub responseEventHandler(ByVal sender As Object, ByVal e As ResponseEventArgs)

    ''' <summary>The receivers and their indexed properties.</summary>
    Public Class RIDeviceReceivers
        Public Enum PollingMode
            NoPolling = 0
            PrePolling = 1
            Indefinite = 2
        End Enum

        Public Enum ReceiverMode
            Receiver = 0
        End Enum

        Protected Class Receiver
            Public Serial, Type, Channel, UserArea As String
            Public Mode As ReceiverMode
        End Class

        Protected ReadOnly m_lReceivers As New List(Of Receiver)

        ' Finds the receivers of the setting and returns how many there are.
        Public Function Enumerate() As Integer
            m_lReceivers.Clear()
            Dim sList As String = Environment.GetEnvironmentVariable("RI_RECEIVERS")
            If String.IsNullOrEmpty(sList) Then sList = "0A1B2C3D:RF:001"
            For Each sEntry As String In sList.Split(";"c)
                Dim a() As String = sEntry.Split(":"c)
                If a(0).Trim() = "" Then Continue For
                m_lReceivers.Add(New Receiver With {.Serial = a(0).Trim(), .Type = If(a.Length > 1, a(1), "RF"), .Channel = If(a.Length > 2, a(2), "001"), .UserArea = ""})
            Next
            Return m_lReceivers.Count
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_lReceivers.Count
            End Get
        End Property

        Public ReadOnly Property Type(ByVal Index As Integer) As String
            Get
                Return m_lReceivers(Index).Type
            End Get
        End Property

        Public ReadOnly Property Description(ByVal Index As Integer) As String
            Get
                Return m_lReceivers(Index).Type & " receiver"
            End Get
        End Property

        Public ReadOnly Property Manufacturer(ByVal Index As Integer) As String
            Get
                Return "Stand-in"
            End Get
        End Property

        Public ReadOnly Property ManufacturerId(ByVal Index As Integer) As String
            Get
                Return "0"
            End Get
        End Property

        Public ReadOnly Property USBSerialNumber(ByVal Index As Integer) As String
            Get
                Return m_lReceivers(Index).Serial
            End Get
        End Property

        Public ReadOnly Property SerialNumber(ByVal Index As Integer) As String
            Get
                Return m_lReceivers(Index).Serial
            End Get
        End Property

        Public ReadOnly Property Version(ByVal Index As Integer) As String
            Get
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property UserArea(ByVal Index As Integer) As String
            Get
                Return m_lReceivers(Index).UserArea
            End Get
        End Property

        ' The channel of an RF receiver ("n/a" for others).
        Public Property Channel(ByVal Index As Integer) As String
            Get
                Return If(m_lReceivers(Index).Type = "RF", m_lReceivers(Index).Channel, "n/a")
            End Get
            Set(ByVal value As String)
                m_lReceivers(Index).Channel = value
            End Set
        End Property

        Public Property ReceiveMode(ByVal Index As Integer) As ReceiverMode
            Get
                Return m_lReceivers(Index).Mode
            End Get
            Set(ByVal value As ReceiverMode)
                m_lReceivers(Index).Mode = value
            End Set
        End Property
    End Class

    ''' <summary>The device: the receivers, their accessor forms, polling, matching and responses.</summary>
    Public Class RIDevice
        Inherits RIDeviceReceivers

        Public Event Response As responseEventHandler
        Public Property Polling As Boolean
        Public Property PollingType As PollingMode
        Public Property Matching As Boolean

        ' The library's own licence check: no key is known.
        Public Function Initialize(ByVal Key As String) As Boolean
            Return False
        End Function

        Public Sub Close()
            Polling = False
            Matching = False
        End Sub

        Public Function StartPolling(ByVal Mode As PollingMode) As Boolean
            Polling = True
            PollingType = Mode
            Return True
        End Function

        Public Sub EndPolling()
            Polling = False
        End Sub

        Public Sub StartMatching()
            Matching = True
        End Sub

        Public Sub EndMatching()
            Matching = False
        End Sub

        Public Sub SetUserArea(ByVal Index As Integer, ByVal Value As String, ByVal Key As String)
            m_lReceivers(Index).UserArea = Value
        End Sub

        ' A keypad press on a receiver, raised as Response while polling or matching.
        Public Sub Press(ByVal Index As Integer, ByVal KeypadId As String, ByVal Key As String)
            If Not (Polling OrElse Matching) Then Return
            RaiseEvent Response(Me, New ResponseEventArgs With {.SerialNumber = SerialNumber(Index), .DeviceId = KeypadId, .ControlNumber = "1", .Response = Key})
        End Sub

        ' The accessor forms that C# callers and frmSetup use.
        Public Shadows Function get_Type(ByVal Index As Integer) As String
            Return Type(Index)
        End Function
        Public Shadows Function get_Description(ByVal Index As Integer) As String
            Return Description(Index)
        End Function
        Public Shadows Function get_Manufacturer(ByVal Index As Integer) As String
            Return Manufacturer(Index)
        End Function
        Public Shadows Function get_ManufacturerId(ByVal Index As Integer) As String
            Return ManufacturerId(Index)
        End Function
        Public Shadows Function get_USBSerialNumber(ByVal Index As Integer) As String
            Return USBSerialNumber(Index)
        End Function
        Public Shadows Function get_SerialNumber(ByVal Index As Integer) As String
            Return SerialNumber(Index)
        End Function
        Public Shadows Function get_UserArea(ByVal Index As Integer) As String
            Return UserArea(Index)
        End Function
        Public Shadows Function get_Version(ByVal Index As Integer) As String
            Return Version(Index)
        End Function
        Public Shadows Function get_Channel(ByVal Index As Integer) As String
            Return Channel(Index)
        End Function
        Public Shadows Sub set_Channel(ByVal Index As Integer, ByVal Value As String)
            Channel(Index) = Value
        End Sub
    End Class
End Namespace
