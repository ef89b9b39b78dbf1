' Windows Forms dialog whose constructor wires the form to its hardware links. It collects the
' five step panels into an indexable array and opens one serial-port wrapper whose received data
' goes to SCOM_Receive. It keeps the supplied response device, configures a vPadHostAPI listener
' on the locally configured port, and creates two timers. It then runs InitializePolling and, if
' the device reports at least one unit, SetChannels. The many private fields carry state between
' the form's handlers, and the public events let other code receive data and commands.
Partial Friend Class frmSetup
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' ResponseDevice is passed ByRef, but it is only read into RIAPI. Because RIAPI is declared
	''' WithEvents, any handlers on it become active at that assignment.
	''' </summary>
	Public Sub New(ByRef ResponseDevice As ResponsiveInnovations.RIDevice)
		MyBase.New()

        'This call is required by the Windows Form Designer.
        Language.InitLanguage()
        InitializeComponent()
        SetFormText()

		'Set up an array holding the number of panel objects on the form
		'so they can be referenced later in the code.
		picStep(0) = Me.pnlStep0
		' picStep lets code pick a panel by step number, for example picStep(m_iCurStep), instead
		' of naming each panel. Index 4 is the highest the array allows.
		picStep(1) = Me.pnlStep1
		picStep(2) = Me.pnlStep2
		picStep(3) = Me.pnlStep3
        picStep(4) = Me.pnlStep4

        ' SCOM is resized to exactly one element, index 0, which discards any earlier contents.
        ' m_iSCOMs is not set here.
        ReDim SCOM(0)

        SCOM(0) = New MyComm(0)        'Initialize the com port object
        ' The handler is attached with AddHandler because SCOM is a plain array, not a WithEvents
        ' field.
        AddHandler SCOM(0).DataReceived, AddressOf SCOM_Receive

        Me.RIAPI = ResponseDevice

        '---------TAPHOST.NET-----------
        vPadHost = New vPadHostAPI

        ' The host is configured before InitializePolling and SetChannels run. It accepts up to
        ' 10000 connections with a pending-request queue of 100, keeps connections alive, and does
        ' not linger on close.
        vPadHost.Config("MaxConnections=10000")
        vPadHost.ConnectionBacklog = 100 'increase connection request limit
        vPadHost.KeepAlive = True
        vPadHost.Linger = False
        vPadHost.LocalPort = TPRDWOther.m_oSettings.LocalvPadPort

        ' Both timers are created here but not started, since a Windows Forms Timer starts
        ' disabled. The update timer's 500 ms interval is five times the poll-item timer's 100 ms.
        tmrNewPollItem = New Timer
        tmrNewPollItem.Interval = 100
        tmrUpdate = New Timer
        tmrUpdate.Interval = 500

        Me.InitializePolling()

        ' With zero devices, SetChannels is skipped, so the channel setup it performs does not
        ' happen.
        If Me.RIAPI.Count > 0 Then 'If we have at least one Response device talk to it.
            SetChannels()           'Find out what the channels are supposed to be.
        End If

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit Dispose, when disposing is True. The
        ' base class is then always called so the form's own handle and controls are freed.
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents pnlSummary As System.Windows.Forms.Panel
    Friend WithEvents SumView As System.Windows.Forms.ListView
    Friend WithEvents lblCapSummary As System.Windows.Forms.Label
    Friend WithEvents pnlStep As System.Windows.Forms.Panel
    Friend WithEvents pnlStep0 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents BrandView As System.Windows.Forms.ListView
    Friend WithEvents pnlStep1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PortView As System.Windows.Forms.ListView
    Friend WithEvents lblvPadPort As System.Windows.Forms.Label
    Friend WithEvents lblNoPorts As System.Windows.Forms.Label
    Friend WithEvents Image1 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlStep2 As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents pnlvPad As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblHost As System.Windows.Forms.Label
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents imgKeypad As System.Windows.Forms.PictureBox
    Friend WithEvents imgSearch As System.Windows.Forms.PictureBox
    Friend WithEvents tmrSearch As System.Windows.Forms.Timer
    Friend WithEvents lblCOM As System.Windows.Forms.Label
    Friend WithEvents lblHardware As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents pnlStep3 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblCapacity As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents UseView As System.Windows.Forms.ListView
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtStartKey As System.Windows.Forms.TextBox
    Friend WithEvents txtEndKey As System.Windows.Forms.TextBox
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
#End Region

    ''' <summary>
    ''' The upper bound of 4 gives five slots, matching the five step panels assigned in the
    ''' constructor.
    ''' </summary>
    Private picStep(4) As System.Windows.Forms.Panel
    Public SCOM() As MyComm
    Public WithEvents RIAPI As ResponsiveInnovations.RIDevice
    Public WithEvents vPadHost As vPadHostAPI
    Private oPRSW As New PRS.API
    Private m_iCurStep As Integer
    Private m_bOnHold As Boolean
    Private m_iLastColClicked As Integer
    Private m_iSortOrder As Integer
    Private m_sLastLoc As String
    Private m_bForce As Boolean
    Private m_iTimerMinutes As Integer
    Private m_dCurStamp As Double
    Private m_lTotalPoints As Long
    Private m_iTotalTime As Integer
    Private m_bSSTimeReset As Boolean
    Private m_lPoints() As Long
    Private m_bHardwareBrands() As Boolean
    Private m_bSkip As Boolean
    Private m_sInputStr As String
    Private m_bLimitSteps As Boolean
    Private m_bAdjust As Boolean
    Private m_bIsFixed As Boolean
    Private m_sExtraIDs() As String
    Private m_iSCOMs As Integer
    Private m_lNumScks As Long = 0
    Private m_svPadBuffer() As String
    Private m_sBuffer As String
    Private m_bSkipChange As Boolean = False
    Private m_bInitialized As Boolean
    Private m_bInitOnFinish As Boolean = False
    Private m_iChannelMin As Integer
    Private m_iChannelMax As Integer
    Private m_aDataIn As New ArrayList
    Private m_aFeedBack As New ArrayList
    ''' <summary>
    ''' Declared WithEvents so their Tick handlers attach once the constructor assigns new Timer
    ''' instances.
    ''' </summary>
    Private WithEvents tmrNewPollItem As System.Windows.Forms.Timer
    Private WithEvents tmrUpdate As System.Windows.Forms.Timer
    ''' <summary>
    ''' These ArrayLists are created with the form, so they are empty but never Nothing when the
    ''' constructor runs.
    ''' </summary>
    Private m_aNewPollItems As New ArrayList
    Friend m_frmMag As frmMagnify
    Public Event NewData As NewDataEventHandler
    Public Event NewCommand As NewCommandEventHandler
    Public Event NewPresenterCommand As NewPresenterCommandEventHandler
    Public Event IsResps As IsRespsEventHandler
    Private m_lLastUpdate As Date
    Private b_working As Boolean = False
    Private b_DialogUp As Boolean = False
    Public m_bEnding As Boolean = False

    ''' <summary>
    ''' Ansi marshals any strings as single-byte text. The ByRef Byte passes the address of the
    ''' first byte of a caller's buffer, and id and key_code are passed by reference.
    ''' </summary>
    Private Declare Ansi Function hitt_inspect Lib "h-ittsdk.dll" (ByRef Bytes As Byte, ByRef id As Integer, ByRef key_code As Integer) As Integer
End Class
