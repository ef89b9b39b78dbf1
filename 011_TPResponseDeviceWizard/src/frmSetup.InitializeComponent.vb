Option Strict Off
Option Explicit On

Partial Friend Class frmSetup
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetup))
        Me.pnlSummary = New System.Windows.Forms.Panel
        Me.btnRestart = New System.Windows.Forms.Button
        Me.btnRunTest = New System.Windows.Forms.Button
        Me.btnChangeRange = New System.Windows.Forms.Button
        Me.lblCapSummary = New System.Windows.Forms.Label
        Me.label1 = New System.Windows.Forms.Label
        Me.SumView = New System.Windows.Forms.ListView
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlStep = New System.Windows.Forms.Panel
        Me.lblSearchCOM = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlStep0 = New System.Windows.Forms.Panel
        Me.chkSerial = New System.Windows.Forms.CheckBox
        Me.optSmall = New System.Windows.Forms.RadioButton
        Me.optLarge = New System.Windows.Forms.RadioButton
        Me.BrandView = New System.Windows.Forms.ListView
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.imgList32 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label5 = New System.Windows.Forms.Label
        Me.pnlStep1 = New System.Windows.Forms.Panel
        Me.Label16 = New System.Windows.Forms.Label
        Me.btnRefreshConfig = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.btnvPadPort = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblvPadPort = New System.Windows.Forms.Label
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.lblNoPorts = New System.Windows.Forms.Label
        Me.PortView = New System.Windows.Forms.ListView
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.Label8 = New System.Windows.Forms.Label
        Me.pnlStep2 = New System.Windows.Forms.Panel
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblCOM = New System.Windows.Forms.Label
        Me.imgSearch = New System.Windows.Forms.PictureBox
        Me.pnlvPad = New System.Windows.Forms.Panel
        Me.lblPort = New System.Windows.Forms.Label
        Me.lblIP = New System.Windows.Forms.Label
        Me.lblHost = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnSkipVerification = New System.Windows.Forms.Button
        Me.btnAgain = New System.Windows.Forms.Button
        Me.btnMoveOn = New System.Windows.Forms.Button
        Me.imgKeypad = New System.Windows.Forms.PictureBox
        Me.lblPromptKeypad = New System.Windows.Forms.Label
        Me.lblHardware = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.tmrSearch = New System.Windows.Forms.Timer(Me.components)
        Me.pnlStep3 = New System.Windows.Forms.Panel
        Me.lblChannels = New System.Windows.Forms.Label
        Me.txtChannel = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtEndKey = New System.Windows.Forms.TextBox
        Me.txtStartKey = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.UseView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblCapacity = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.chkGroupLocs = New System.Windows.Forms.CheckBox
        Me.pnlStep4 = New System.Windows.Forms.Panel
        Me.chkMag = New System.Windows.Forms.CheckBox
        Me.btnTest = New System.Windows.Forms.Button
        Me.PollView = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.Label20 = New System.Windows.Forms.Label
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.imgListSearch = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuID = New System.Windows.Forms.ContextMenu
        Me.mnuFixed = New System.Windows.Forms.MenuItem
        Me.mnuProgrammable = New System.Windows.Forms.MenuItem
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.bgWorker = New System.ComponentModel.BackgroundWorker
        Me.pnlSummary.SuspendLayout()
        Me.pnlStep.SuspendLayout()
        Me.pnlStep0.SuspendLayout()
        Me.pnlStep1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep2.SuspendLayout()
        CType(Me.imgSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlvPad.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.imgKeypad, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep3.SuspendLayout()
        Me.pnlStep4.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSummary
        '
        Me.pnlSummary.BackColor = System.Drawing.Color.White
        Me.pnlSummary.Controls.Add(Me.btnRestart)
        Me.pnlSummary.Controls.Add(Me.btnRunTest)
        Me.pnlSummary.Controls.Add(Me.btnChangeRange)
        Me.pnlSummary.Controls.Add(Me.lblCapSummary)
        Me.pnlSummary.Controls.Add(Me.label1)
        Me.pnlSummary.Controls.Add(Me.SumView)
        Me.pnlSummary.Location = New System.Drawing.Point(0, 0)
        Me.pnlSummary.Name = "pnlSummary"
        Me.pnlSummary.Size = New System.Drawing.Size(600, 344)
        Me.pnlSummary.TabIndex = 5
        Me.pnlSummary.Visible = False
        '
        'btnRestart
        '
        Me.btnRestart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRestart.Location = New System.Drawing.Point(20, 314)
        Me.btnRestart.Name = "btnRestart"
        Me.btnRestart.Size = New System.Drawing.Size(159, 24)
        Me.btnRestart.TabIndex = 43
        Me.btnRestart.Text = "Restart Wizard"
        Me.ToolTip1.SetToolTip(Me.btnRestart, "Click to clear the current configuration and restart the wizard")
        '
        'btnRunTest
        '
        Me.btnRunTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRunTest.Location = New System.Drawing.Point(20, 288)
        Me.btnRunTest.Name = "btnRunTest"
        Me.btnRunTest.Size = New System.Drawing.Size(159, 24)
        Me.btnRunTest.TabIndex = 42
        Me.btnRunTest.Text = "Run Polling Test"
        Me.ToolTip1.SetToolTip(Me.btnRunTest, "Click to run the polling test")
        '
        'btnChangeRange
        '
        Me.btnChangeRange.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChangeRange.Location = New System.Drawing.Point(20, 262)
        Me.btnChangeRange.Name = "btnChangeRange"
        Me.btnChangeRange.Size = New System.Drawing.Size(159, 24)
        Me.btnChangeRange.TabIndex = 41
        Me.btnChangeRange.Text = "Change Range/Channel(s)"
        Me.ToolTip1.SetToolTip(Me.btnChangeRange, "Click to change the device range(s)")
        '
        'lblCapSummary
        '
        Me.lblCapSummary.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCapSummary.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblCapSummary.Location = New System.Drawing.Point(292, 258)
        Me.lblCapSummary.Name = "lblCapSummary"
        Me.lblCapSummary.Size = New System.Drawing.Size(288, 18)
        Me.lblCapSummary.TabIndex = 13
        Me.lblCapSummary.Text = "License Capacity: 5"
        Me.lblCapSummary.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.label1.Location = New System.Drawing.Point(15, 8)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(348, 23)
        Me.label1.TabIndex = 0
        Me.label1.Text = "Response device configuration summary"
        '
        'SumView
        '
        Me.SumView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SumView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12})
        Me.SumView.FullRowSelect = True
        Me.SumView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.SumView.Location = New System.Drawing.Point(20, 48)
        Me.SumView.MultiSelect = False
        Me.SumView.Name = "SumView"
        Me.SumView.Size = New System.Drawing.Size(560, 208)
        Me.SumView.SmallImageList = Me.ImageList1
        Me.SumView.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.SumView, "Press ""F5"" to refresh the configuration summary")
        Me.SumView.UseCompatibleStateImageBehavior = False
        Me.SumView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Response Device"
        Me.ColumnHeader9.Width = 213
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Location"
        Me.ColumnHeader10.Width = 140
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "Device Range"
        Me.ColumnHeader11.Width = 119
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "Channel"
        Me.ColumnHeader12.Width = 67
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "")
        '
        'pnlStep
        '
        Me.pnlStep.BackColor = System.Drawing.Color.White
        Me.pnlStep.Controls.Add(Me.lblSearchCOM)
        Me.pnlStep.Controls.Add(Me.Label2)
        Me.pnlStep.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep.Name = "pnlStep"
        Me.pnlStep.Size = New System.Drawing.Size(600, 344)
        Me.pnlStep.TabIndex = 8
        '
        'lblSearchCOM
        '
        Me.lblSearchCOM.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearchCOM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblSearchCOM.Location = New System.Drawing.Point(98, 123)
        Me.lblSearchCOM.Name = "lblSearchCOM"
        Me.lblSearchCOM.Size = New System.Drawing.Size(404, 80)
        Me.lblSearchCOM.TabIndex = 27
        Me.lblSearchCOM.Text = "The wizard is currently searching for valid COM ports.  To skip this search press " & _
            "the ""Esc"" key or click the ""Cancel"" button."
        Me.lblSearchCOM.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.lblSearchCOM.Visible = False
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(148, 163)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(304, 18)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Please wait while loading..."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlStep0
        '
        Me.pnlStep0.BackColor = System.Drawing.Color.White
        Me.pnlStep0.Controls.Add(Me.chkSerial)
        Me.pnlStep0.Controls.Add(Me.optSmall)
        Me.pnlStep0.Controls.Add(Me.optLarge)
        Me.pnlStep0.Controls.Add(Me.BrandView)
        Me.pnlStep0.Controls.Add(Me.Label5)
        Me.pnlStep0.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep0.Name = "pnlStep0"
        Me.pnlStep0.Size = New System.Drawing.Size(600, 344)
        Me.pnlStep0.TabIndex = 9
        Me.pnlStep0.Visible = False
        '
        'chkSerial
        '
        Me.chkSerial.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSerial.Location = New System.Drawing.Point(16, 308)
        Me.chkSerial.Name = "chkSerial"
        Me.chkSerial.Size = New System.Drawing.Size(412, 30)
        Me.chkSerial.TabIndex = 17
        Me.chkSerial.Text = "My receiver uses a serial port or serial to USB converter"
        Me.chkSerial.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'optSmall
        '
        Me.optSmall.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optSmall.Location = New System.Drawing.Point(434, 307)
        Me.optSmall.Name = "optSmall"
        Me.optSmall.Size = New System.Drawing.Size(150, 16)
        Me.optSmall.TabIndex = 16
        Me.optSmall.Text = "Small Icons"
        '
        'optLarge
        '
        Me.optLarge.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optLarge.Location = New System.Drawing.Point(434, 324)
        Me.optLarge.Name = "optLarge"
        Me.optLarge.Size = New System.Drawing.Size(150, 16)
        Me.optLarge.TabIndex = 15
        Me.optLarge.Text = "Large Icons"
        '
        'BrandView
        '
        Me.BrandView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BrandView.CheckBoxes = True
        Me.BrandView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6})
        Me.BrandView.FullRowSelect = True
        Me.BrandView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.BrandView.LargeImageList = Me.imgList32
        Me.BrandView.Location = New System.Drawing.Point(16, 56)
        Me.BrandView.MultiSelect = False
        Me.BrandView.Name = "BrandView"
        Me.BrandView.Size = New System.Drawing.Size(568, 248)
        Me.BrandView.SmallImageList = Me.ImageList1
        Me.BrandView.TabIndex = 14
        Me.BrandView.UseCompatibleStateImageBehavior = False
        Me.BrandView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Response Device"
        Me.ColumnHeader6.Width = 544
        '
        'imgList32
        '
        Me.imgList32.ImageStream = CType(resources.GetObject("imgList32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList32.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList32.Images.SetKeyName(0, "")
        Me.imgList32.Images.SetKeyName(1, "")
        Me.imgList32.Images.SetKeyName(2, "")
        Me.imgList32.Images.SetKeyName(3, "")
        Me.imgList32.Images.SetKeyName(4, "")
        Me.imgList32.Images.SetKeyName(5, "")
        Me.imgList32.Images.SetKeyName(6, "")
        Me.imgList32.Images.SetKeyName(7, "")
        Me.imgList32.Images.SetKeyName(8, "")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(15, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(371, 23)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Please select which device(s) you are using"
        '
        'pnlStep1
        '
        Me.pnlStep1.BackColor = System.Drawing.Color.White
        Me.pnlStep1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlStep1.Controls.Add(Me.Label16)
        Me.pnlStep1.Controls.Add(Me.btnRefreshConfig)
        Me.pnlStep1.Controls.Add(Me.GroupBox2)
        Me.pnlStep1.Controls.Add(Me.Image1)
        Me.pnlStep1.Controls.Add(Me.lblNoPorts)
        Me.pnlStep1.Controls.Add(Me.PortView)
        Me.pnlStep1.Controls.Add(Me.Label8)
        Me.pnlStep1.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(600, 344)
        Me.pnlStep1.TabIndex = 10
        Me.pnlStep1.Visible = False
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(308, 44)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(184, 13)
        Me.Label16.TabIndex = 20
        Me.Label16.Text = "Refresh COM port list"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnRefreshConfig
        '
        Me.btnRefreshConfig.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRefreshConfig.Location = New System.Drawing.Point(497, 38)
        Me.btnRefreshConfig.Name = "btnRefreshConfig"
        Me.btnRefreshConfig.Size = New System.Drawing.Size(74, 24)
        Me.btnRefreshConfig.TabIndex = 19
        Me.btnRefreshConfig.Text = "Refresh"
        Me.btnRefreshConfig.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.btnvPadPort)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.lblvPadPort)
        Me.GroupBox2.Location = New System.Drawing.Point(20, 235)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(560, 102)
        Me.GroupBox2.TabIndex = 18
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "vPad"
        '
        'Label11
        '
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(8, 34)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(470, 62)
        Me.Label11.TabIndex = 43
        Me.Label11.Text = "Please note that Turning vPad uses Local Port 1001 by default but other applicati" & _
            "ons may also use this port or you may be limited to certain ports due to network" & _
            " security reasons."
        '
        'btnvPadPort
        '
        Me.btnvPadPort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnvPadPort.Location = New System.Drawing.Point(479, 48)
        Me.btnvPadPort.Name = "btnvPadPort"
        Me.btnvPadPort.Size = New System.Drawing.Size(72, 24)
        Me.btnvPadPort.TabIndex = 42
        Me.btnvPadPort.Text = "Change"
        Me.ToolTip1.SetToolTip(Me.btnvPadPort, "Click to change the current vPad port")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 14)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Current vPad Port:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblvPadPort
        '
        Me.lblvPadPort.BackColor = System.Drawing.Color.Transparent
        Me.lblvPadPort.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblvPadPort.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblvPadPort.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblvPadPort.Location = New System.Drawing.Point(120, 16)
        Me.lblvPadPort.Name = "lblvPadPort"
        Me.lblvPadPort.Size = New System.Drawing.Size(64, 18)
        Me.lblvPadPort.TabIndex = 15
        Me.lblvPadPort.Text = "1001"
        Me.ToolTip1.SetToolTip(Me.lblvPadPort, "Click to change the current vPad Port Number")
        '
        'Image1
        '
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(25, 42)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(16, 16)
        Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Image1.TabIndex = 17
        Me.Image1.TabStop = False
        Me.Image1.Visible = False
        '
        'lblNoPorts
        '
        Me.lblNoPorts.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoPorts.Location = New System.Drawing.Point(44, 45)
        Me.lblNoPorts.Name = "lblNoPorts"
        Me.lblNoPorts.Size = New System.Drawing.Size(299, 14)
        Me.lblNoPorts.TabIndex = 16
        Me.lblNoPorts.Text = "No accessible COM ports were found"
        Me.lblNoPorts.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNoPorts.Visible = False
        '
        'PortView
        '
        Me.PortView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PortView.CheckBoxes = True
        Me.PortView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7, Me.ColumnHeader8})
        Me.PortView.FullRowSelect = True
        Me.PortView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.PortView.LargeImageList = Me.ImageList1
        Me.PortView.Location = New System.Drawing.Point(20, 64)
        Me.PortView.MultiSelect = False
        Me.PortView.Name = "PortView"
        Me.PortView.Size = New System.Drawing.Size(560, 167)
        Me.PortView.SmallImageList = Me.ImageList1
        Me.PortView.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.PortView, "Click ""F5"" to refresh COM port list")
        Me.PortView.UseCompatibleStateImageBehavior = False
        Me.PortView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Location"
        Me.ColumnHeader7.Width = 190
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Status"
        Me.ColumnHeader8.Width = 347
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(15, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(577, 23)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Please check the ports to be searched"
        '
        'pnlStep2
        '
        Me.pnlStep2.BackColor = System.Drawing.Color.White
        Me.pnlStep2.Controls.Add(Me.lblStatus)
        Me.pnlStep2.Controls.Add(Me.lblCOM)
        Me.pnlStep2.Controls.Add(Me.imgSearch)
        Me.pnlStep2.Controls.Add(Me.pnlvPad)
        Me.pnlStep2.Controls.Add(Me.GroupBox1)
        Me.pnlStep2.Controls.Add(Me.Label10)
        Me.pnlStep2.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(600, 344)
        Me.pnlStep2.TabIndex = 11
        Me.pnlStep2.Visible = False
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblStatus.Location = New System.Drawing.Point(16, 86)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(296, 18)
        Me.lblStatus.TabIndex = 25
        Me.lblStatus.Text = "Searching..."
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCOM
        '
        Me.lblCOM.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCOM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblCOM.Location = New System.Drawing.Point(473, 54)
        Me.lblCOM.Name = "lblCOM"
        Me.lblCOM.Size = New System.Drawing.Size(120, 23)
        Me.lblCOM.TabIndex = 22
        Me.lblCOM.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'imgSearch
        '
        Me.imgSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.imgSearch.Image = CType(resources.GetObject("imgSearch.Image"), System.Drawing.Image)
        Me.imgSearch.Location = New System.Drawing.Point(484, 2)
        Me.imgSearch.Name = "imgSearch"
        Me.imgSearch.Size = New System.Drawing.Size(98, 54)
        Me.imgSearch.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgSearch.TabIndex = 19
        Me.imgSearch.TabStop = False
        Me.imgSearch.Tag = "0"
        '
        'pnlvPad
        '
        Me.pnlvPad.Controls.Add(Me.lblPort)
        Me.pnlvPad.Controls.Add(Me.lblIP)
        Me.pnlvPad.Controls.Add(Me.lblHost)
        Me.pnlvPad.Controls.Add(Me.Label14)
        Me.pnlvPad.Controls.Add(Me.Label13)
        Me.pnlvPad.Controls.Add(Me.Label12)
        Me.pnlvPad.Location = New System.Drawing.Point(24, 164)
        Me.pnlvPad.Name = "pnlvPad"
        Me.pnlvPad.Size = New System.Drawing.Size(305, 96)
        Me.pnlvPad.TabIndex = 15
        Me.pnlvPad.Visible = False
        '
        'lblPort
        '
        Me.lblPort.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPort.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblPort.Location = New System.Drawing.Point(120, 62)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(184, 18)
        Me.lblPort.TabIndex = 19
        Me.lblPort.Text = "1001"
        Me.lblPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblIP
        '
        Me.lblIP.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblIP.Location = New System.Drawing.Point(120, 38)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(184, 18)
        Me.lblIP.TabIndex = 18
        Me.lblIP.Text = "192.168.0.1"
        Me.lblIP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHost
        '
        Me.lblHost.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHost.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblHost.Location = New System.Drawing.Point(120, 14)
        Me.lblHost.Name = "lblHost"
        Me.lblHost.Size = New System.Drawing.Size(184, 18)
        Me.lblHost.TabIndex = 17
        Me.lblHost.Text = "workstation1.example"
        Me.lblHost.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(16, 64)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(96, 14)
        Me.Label14.TabIndex = 16
        Me.Label14.Text = "Port Number:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(16, 40)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(84, 14)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = "IP Address:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(16, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(102, 14)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "Friendly Name:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnSkipVerification)
        Me.GroupBox1.Controls.Add(Me.btnAgain)
        Me.GroupBox1.Controls.Add(Me.btnMoveOn)
        Me.GroupBox1.Controls.Add(Me.imgKeypad)
        Me.GroupBox1.Controls.Add(Me.lblPromptKeypad)
        Me.GroupBox1.Controls.Add(Me.lblHardware)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 98)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(568, 208)
        Me.GroupBox1.TabIndex = 27
        Me.GroupBox1.TabStop = False
        '
        'btnSkipVerification
        '
        Me.btnSkipVerification.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSkipVerification.Location = New System.Drawing.Point(440, 146)
        Me.btnSkipVerification.MaximumSize = New System.Drawing.Size(120, 24)
        Me.btnSkipVerification.MinimumSize = New System.Drawing.Size(120, 24)
        Me.btnSkipVerification.Name = "btnSkipVerification"
        Me.btnSkipVerification.Size = New System.Drawing.Size(120, 24)
        Me.btnSkipVerification.TabIndex = 44
        Me.btnSkipVerification.Text = "Skip Verification"
        Me.btnSkipVerification.Visible = False
        '
        'btnAgain
        '
        Me.btnAgain.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAgain.Location = New System.Drawing.Point(440, 176)
        Me.btnAgain.MaximumSize = New System.Drawing.Size(120, 24)
        Me.btnAgain.MinimumSize = New System.Drawing.Size(120, 24)
        Me.btnAgain.Name = "btnAgain"
        Me.btnAgain.Size = New System.Drawing.Size(120, 24)
        Me.btnAgain.TabIndex = 43
        Me.btnAgain.Text = "Search Again"
        Me.btnAgain.Visible = False
        '
        'btnMoveOn
        '
        Me.btnMoveOn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMoveOn.Location = New System.Drawing.Point(456, 176)
        Me.btnMoveOn.Name = "btnMoveOn"
        Me.btnMoveOn.Size = New System.Drawing.Size(104, 24)
        Me.btnMoveOn.TabIndex = 42
        Me.btnMoveOn.Text = "Not Found"
        Me.btnMoveOn.Visible = False
        '
        'imgKeypad
        '
        Me.imgKeypad.BackColor = System.Drawing.Color.White
        Me.imgKeypad.Image = CType(resources.GetObject("imgKeypad.Image"), System.Drawing.Image)
        Me.imgKeypad.Location = New System.Drawing.Point(496, 14)
        Me.imgKeypad.Name = "imgKeypad"
        Me.imgKeypad.Size = New System.Drawing.Size(60, 60)
        Me.imgKeypad.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgKeypad.TabIndex = 17
        Me.imgKeypad.TabStop = False
        '
        'lblPromptKeypad
        '
        Me.lblPromptKeypad.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPromptKeypad.Location = New System.Drawing.Point(5, 14)
        Me.lblPromptKeypad.Name = "lblPromptKeypad"
        Me.lblPromptKeypad.Size = New System.Drawing.Size(485, 91)
        Me.lblPromptKeypad.TabIndex = 14
        '
        'lblHardware
        '
        Me.lblHardware.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHardware.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblHardware.Location = New System.Drawing.Point(5, 188)
        Me.lblHardware.Name = "lblHardware"
        Me.lblHardware.Size = New System.Drawing.Size(320, 17)
        Me.lblHardware.TabIndex = 24
        Me.lblHardware.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(15, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(463, 23)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Search for your Response Device(s)"
        '
        'tmrSearch
        '
        Me.tmrSearch.Interval = 50
        '
        'pnlStep3
        '
        Me.pnlStep3.BackColor = System.Drawing.Color.White
        Me.pnlStep3.Controls.Add(Me.lblChannels)
        Me.pnlStep3.Controls.Add(Me.txtChannel)
        Me.pnlStep3.Controls.Add(Me.Label9)
        Me.pnlStep3.Controls.Add(Me.txtEndKey)
        Me.pnlStep3.Controls.Add(Me.txtStartKey)
        Me.pnlStep3.Controls.Add(Me.Label15)
        Me.pnlStep3.Controls.Add(Me.UseView)
        Me.pnlStep3.Controls.Add(Me.Label4)
        Me.pnlStep3.Controls.Add(Me.lblCapacity)
        Me.pnlStep3.Controls.Add(Me.Label17)
        Me.pnlStep3.Controls.Add(Me.chkGroupLocs)
        Me.pnlStep3.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep3.Name = "pnlStep3"
        Me.pnlStep3.Size = New System.Drawing.Size(600, 344)
        Me.pnlStep3.TabIndex = 12
        Me.pnlStep3.Visible = False
        '
        'lblChannels
        '
        Me.lblChannels.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChannels.Location = New System.Drawing.Point(322, 296)
        Me.lblChannels.Name = "lblChannels"
        Me.lblChannels.Size = New System.Drawing.Size(196, 18)
        Me.lblChannels.TabIndex = 19
        Me.lblChannels.Text = "Channel:"
        Me.lblChannels.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtChannel
        '
        Me.txtChannel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtChannel.Enabled = False
        Me.txtChannel.Location = New System.Drawing.Point(524, 295)
        Me.txtChannel.MaxLength = 4
        Me.txtChannel.Name = "txtChannel"
        Me.txtChannel.Size = New System.Drawing.Size(56, 21)
        Me.txtChannel.TabIndex = 20
        '
        'Label9
        '
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(20, 236)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(252, 80)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Certain Response Device types can be changed to support Fixed ID or Programmable " & _
            "ID devices by right-clicking on the particular item above."
        '
        'txtEndKey
        '
        Me.txtEndKey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEndKey.Location = New System.Drawing.Point(524, 267)
        Me.txtEndKey.MaxLength = 4
        Me.txtEndKey.Name = "txtEndKey"
        Me.txtEndKey.Size = New System.Drawing.Size(56, 21)
        Me.txtEndKey.TabIndex = 17
        '
        'txtStartKey
        '
        Me.txtStartKey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStartKey.Location = New System.Drawing.Point(524, 239)
        Me.txtStartKey.MaxLength = 4
        Me.txtStartKey.Name = "txtStartKey"
        Me.txtStartKey.Size = New System.Drawing.Size(56, 21)
        Me.txtStartKey.TabIndex = 16
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(322, 268)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(196, 18)
        Me.Label15.TabIndex = 15
        Me.Label15.Text = "Ending device number:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UseView
        '
        Me.UseView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UseView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.UseView.FullRowSelect = True
        Me.UseView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.UseView.Location = New System.Drawing.Point(20, 56)
        Me.UseView.MultiSelect = False
        Me.UseView.Name = "UseView"
        Me.UseView.Size = New System.Drawing.Size(560, 176)
        Me.UseView.SmallImageList = Me.ImageList1
        Me.UseView.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.UseView, "Click ""F5"" to refresh the current capacity")
        Me.UseView.UseCompatibleStateImageBehavior = False
        Me.UseView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Response Device"
        Me.ColumnHeader1.Width = 300
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Location"
        Me.ColumnHeader2.Width = 233
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(326, 240)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(192, 18)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Starting device number:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCapacity
        '
        Me.lblCapacity.BackColor = System.Drawing.Color.Transparent
        Me.lblCapacity.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCapacity.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCapacity.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblCapacity.Location = New System.Drawing.Point(20, 39)
        Me.lblCapacity.Name = "lblCapacity"
        Me.lblCapacity.Size = New System.Drawing.Size(308, 18)
        Me.lblCapacity.TabIndex = 9
        Me.lblCapacity.Text = "Current license capacity: 5"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(15, 8)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(235, 23)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Please set keypad range(s)"
        '
        'chkGroupLocs
        '
        Me.chkGroupLocs.CheckAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkGroupLocs.Location = New System.Drawing.Point(472, 21)
        Me.chkGroupLocs.Name = "chkGroupLocs"
        Me.chkGroupLocs.Size = New System.Drawing.Size(121, 35)
        Me.chkGroupLocs.TabIndex = 21
        Me.chkGroupLocs.Text = "Group Locations"
        Me.chkGroupLocs.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.ToolTip1.SetToolTip(Me.chkGroupLocs, "Checking this option will treat all locations as one")
        '
        'pnlStep4
        '
        Me.pnlStep4.BackColor = System.Drawing.Color.White
        Me.pnlStep4.Controls.Add(Me.chkMag)
        Me.pnlStep4.Controls.Add(Me.btnTest)
        Me.pnlStep4.Controls.Add(Me.PollView)
        Me.pnlStep4.Controls.Add(Me.Label20)
        Me.pnlStep4.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep4.Name = "pnlStep4"
        Me.pnlStep4.Size = New System.Drawing.Size(600, 344)
        Me.pnlStep4.TabIndex = 13
        Me.pnlStep4.Visible = False
        '
        'chkMag
        '
        Me.chkMag.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.chkMag.CheckAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMag.Location = New System.Drawing.Point(303, 29)
        Me.chkMag.Name = "chkMag"
        Me.chkMag.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkMag.Size = New System.Drawing.Size(149, 17)
        Me.chkMag.TabIndex = 44
        Me.chkMag.Text = "Magnify Values"
        Me.chkMag.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMag.UseVisualStyleBackColor = True
        '
        'btnTest
        '
        Me.btnTest.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnTest.AutoSize = True
        Me.btnTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTest.Location = New System.Drawing.Point(508, 24)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(72, 24)
        Me.btnTest.TabIndex = 43
        Me.btnTest.Text = "Start Test"
        '
        'PollView
        '
        Me.PollView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PollView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader13, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.PollView.FullRowSelect = True
        Me.PollView.HideSelection = False
        Me.PollView.Location = New System.Drawing.Point(20, 52)
        Me.PollView.MultiSelect = False
        Me.PollView.Name = "PollView"
        Me.PollView.Size = New System.Drawing.Size(560, 288)
        Me.PollView.SmallImageList = Me.ImageList1
        Me.PollView.TabIndex = 14
        Me.PollView.UseCompatibleStateImageBehavior = False
        Me.PollView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Device #"
        Me.ColumnHeader3.Width = 81
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "Device ID"
        Me.ColumnHeader13.Width = 83
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Location"
        Me.ColumnHeader4.Width = 110
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Response"
        Me.ColumnHeader5.Width = 279
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(15, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(253, 23)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "Start the polling test or finish"
        '
        'PBar
        '
        Me.PBar.Location = New System.Drawing.Point(166, 381)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(272, 10)
        Me.PBar.TabIndex = 17
        Me.PBar.Value = 100
        Me.PBar.Visible = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(437, 390)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(8, 8)
        Me.Label6.TabIndex = 20
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(437, 374)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(8, 8)
        Me.Label7.TabIndex = 21
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(159, 374)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(8, 8)
        Me.Label18.TabIndex = 22
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(159, 390)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(8, 8)
        Me.Label19.TabIndex = 23
        '
        'imgListSearch
        '
        Me.imgListSearch.ImageStream = CType(resources.GetObject("imgListSearch.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListSearch.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListSearch.Images.SetKeyName(0, "")
        Me.imgListSearch.Images.SetKeyName(1, "")
        Me.imgListSearch.Images.SetKeyName(2, "")
        Me.imgListSearch.Images.SetKeyName(3, "")
        Me.imgListSearch.Images.SetKeyName(4, "")
        Me.imgListSearch.Images.SetKeyName(5, "")
        Me.imgListSearch.Images.SetKeyName(6, "")
        Me.imgListSearch.Images.SetKeyName(7, "")
        Me.imgListSearch.Images.SetKeyName(8, "")
        Me.imgListSearch.Images.SetKeyName(9, "")
        '
        'mnuID
        '
        Me.mnuID.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFixed, Me.mnuProgrammable})
        '
        'mnuFixed
        '
        Me.mnuFixed.Index = 0
        Me.mnuFixed.Text = "Fixed ID"
        '
        'mnuProgrammable
        '
        Me.mnuProgrammable.Index = 1
        Me.mnuProgrammable.Text = "Programmable ID"
        '
        'btnNext
        '
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(550, 372)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(64, 24)
        Me.btnNext.TabIndex = 40
        Me.btnNext.Text = "Next"
        '
        'btnBack
        '
        Me.btnBack.Enabled = False
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(485, 372)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(64, 24)
        Me.btnBack.TabIndex = 39
        Me.btnBack.Text = "Back"
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(32, 372)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 41
        Me.btnCancel.Text = "Cancel"
        '
        'frmSetup
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Dialog
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(621, 400)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.pnlStep2)
        Me.Controls.Add(Me.pnlStep3)
        Me.Controls.Add(Me.pnlStep4)
        Me.Controls.Add(Me.pnlStep)
        Me.Controls.Add(Me.pnlSummary)
        Me.Controls.Add(Me.pnlStep0)
        Me.Controls.Add(Me.pnlStep1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DraleZa - Response Device Wizard"
        Me.pnlSummary.ResumeLayout(False)
        Me.pnlSummary.PerformLayout()
        Me.pnlStep.ResumeLayout(False)
        Me.pnlStep0.ResumeLayout(False)
        Me.pnlStep0.PerformLayout()
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep2.ResumeLayout(False)
        Me.pnlStep2.PerformLayout()
        CType(Me.imgSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlvPad.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.imgKeypad, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep3.ResumeLayout(False)
        Me.pnlStep3.PerformLayout()
        Me.pnlStep4.ResumeLayout(False)
        Me.pnlStep4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
