Partial Public Class WebCTExp
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WebCTExp))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.pnlLogin = New System.Windows.Forms.Panel
        Me.chkUseSSL = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblWarning = New System.Windows.Forms.Label
        Me.pass = New System.Windows.Forms.TextBox
        Me.uname = New System.Windows.Forms.TextBox
        Me.port = New System.Windows.Forms.TextBox
        Me.server = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.pnlInst = New System.Windows.Forms.Panel
        Me.lblWarning1 = New System.Windows.Forms.Label
        Me.lstBox = New System.Windows.Forms.ListBox
        Me.lblInstSel = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlSection = New System.Windows.Forms.Panel
        Me.lstCourses = New System.Windows.Forms.ListBox
        Me.lblWarning2 = New System.Windows.Forms.Label
        Me.lblCourse = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.pnlSessions = New System.Windows.Forms.Panel
        Me.lblWarning3 = New System.Windows.Forms.Label
        Me.optBackup = New System.Windows.Forms.RadioButton
        Me.lblStepChoice = New System.Windows.Forms.Label
        Me.optSessions = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.SessionView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.BackupView = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ToolBar5 = New System.Windows.Forms.ToolBar
        Me.ToolBarButton11 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton12 = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.pnlPreview = New System.Windows.Forms.Panel
        Me.lblWarning4 = New System.Windows.Forms.Label
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.txtCol = New System.Windows.Forms.TextBox
        Me.chkReports = New System.Windows.Forms.CheckBox
        Me.chkAddGrade = New System.Windows.Forms.CheckBox
        Me.lstPreview = New System.Windows.Forms.ListView
        Me.WebCTID = New System.Windows.Forms.ColumnHeader
        Me.Name1 = New System.Windows.Forms.ColumnHeader
        Me.Score = New System.Windows.Forms.ColumnHeader
        Me.Label10 = New System.Windows.Forms.Label
        Me.lblMax = New System.Windows.Forms.Label
        Me.lblCol = New System.Windows.Forms.Label
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.pnlOpts = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdExp = New System.Windows.Forms.RadioButton
        Me.rdImp = New System.Windows.Forms.RadioButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.pnlSectionImp = New System.Windows.Forms.Panel
        Me.btnSelAll = New System.Windows.Forms.Button
        Me.btnDSelAll = New System.Windows.Forms.Button
        Me.lstSections = New System.Windows.Forms.CheckedListBox
        Me.lblWarning5 = New System.Windows.Forms.Label
        Me.lblImpSec = New System.Windows.Forms.Label
        Me.lblCourseHead = New System.Windows.Forms.Label
        Me.pnlLogin.SuspendLayout()
        Me.pnlInst.SuspendLayout()
        Me.pnlSection.SuspendLayout()
        Me.pnlSessions.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        Me.pnlOpts.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlSectionImp.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(29, 321)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnBack
        '
        Me.btnBack.BackColor = System.Drawing.SystemColors.Control
        Me.btnBack.Enabled = False
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(477, 321)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(74, 24)
        Me.btnBack.TabIndex = 16
        Me.btnBack.Text = "Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.SystemColors.Control
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(557, 321)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(74, 24)
        Me.btnNext.TabIndex = 15
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'pnlLogin
        '
        Me.pnlLogin.BackColor = System.Drawing.Color.White
        Me.pnlLogin.Controls.Add(Me.chkUseSSL)
        Me.pnlLogin.Controls.Add(Me.Label1)
        Me.pnlLogin.Controls.Add(Me.lblWarning)
        Me.pnlLogin.Controls.Add(Me.pass)
        Me.pnlLogin.Controls.Add(Me.uname)
        Me.pnlLogin.Controls.Add(Me.port)
        Me.pnlLogin.Controls.Add(Me.server)
        Me.pnlLogin.Controls.Add(Me.Label4)
        Me.pnlLogin.Controls.Add(Me.Label9)
        Me.pnlLogin.Controls.Add(Me.Label8)
        Me.pnlLogin.Controls.Add(Me.Label7)
        Me.pnlLogin.Controls.Add(Me.Label5)
        Me.pnlLogin.Location = New System.Drawing.Point(0, 0)
        Me.pnlLogin.Name = "pnlLogin"
        Me.pnlLogin.Size = New System.Drawing.Size(590, 294)
        Me.pnlLogin.TabIndex = 18
        '
        'chkUseSSL
        '
        Me.chkUseSSL.AutoSize = True
        Me.chkUseSSL.Location = New System.Drawing.Point(29, 226)
        Me.chkUseSSL.Name = "chkUseSSL"
        Me.chkUseSSL.Size = New System.Drawing.Size(370, 17)
        Me.chkUseSSL.TabIndex = 23
        Me.chkUseSSL.Text = "Using Server-Wide SSL Encryption (ie Server name starts with ""https://"")"
        Me.chkUseSSL.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(144, 187)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(352, 33)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "(if not using WebCT sign-in, please leave password blank)"
        '
        'lblWarning
        '
        Me.lblWarning.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWarning.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning.ForeColor = System.Drawing.Color.IndianRed
        Me.lblWarning.Location = New System.Drawing.Point(138, 54)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(370, 16)
        Me.lblWarning.TabIndex = 21
        Me.lblWarning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pass
        '
        Me.pass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.pass.Location = New System.Drawing.Point(140, 166)
        Me.pass.Name = "pass"
        Me.pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.pass.Size = New System.Drawing.Size(320, 21)
        Me.pass.TabIndex = 16
        '
        'uname
        '
        Me.uname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.uname.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uname.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.uname.Location = New System.Drawing.Point(140, 134)
        Me.uname.Name = "uname"
        Me.uname.Size = New System.Drawing.Size(320, 21)
        Me.uname.TabIndex = 15
        Me.uname.Text = "demouser"
        '
        'port
        '
        Me.port.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.port.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.port.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.port.Location = New System.Drawing.Point(140, 102)
        Me.port.Name = "port"
        Me.port.Size = New System.Drawing.Size(320, 21)
        Me.port.TabIndex = 14
        Me.port.Text = "1602"
        '
        'server
        '
        Me.server.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.server.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.server.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.server.Location = New System.Drawing.Point(140, 70)
        Me.server.Name = "server"
        Me.server.Size = New System.Drawing.Size(320, 21)
        Me.server.TabIndex = 13
        Me.server.Text = "vistapartner.webct.com"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(392, 24)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "WebCT Log-In"
        '
        'Label9
        '
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(26, 169)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(117, 17)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Password:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(26, 134)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(114, 24)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "User Name:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(26, 100)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(114, 24)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Port Number:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(26, 70)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(114, 24)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Server Name (IP):"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlInst
        '
        Me.pnlInst.BackColor = System.Drawing.Color.White
        Me.pnlInst.Controls.Add(Me.lblWarning1)
        Me.pnlInst.Controls.Add(Me.lstBox)
        Me.pnlInst.Controls.Add(Me.lblInstSel)
        Me.pnlInst.Controls.Add(Me.Label2)
        Me.pnlInst.Location = New System.Drawing.Point(0, 0)
        Me.pnlInst.Name = "pnlInst"
        Me.pnlInst.Size = New System.Drawing.Size(550, 252)
        Me.pnlInst.TabIndex = 19
        '
        'lblWarning1
        '
        Me.lblWarning1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWarning1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning1.ForeColor = System.Drawing.Color.IndianRed
        Me.lblWarning1.Location = New System.Drawing.Point(106, 199)
        Me.lblWarning1.Name = "lblWarning1"
        Me.lblWarning1.Size = New System.Drawing.Size(370, 16)
        Me.lblWarning1.TabIndex = 22
        Me.lblWarning1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lstBox
        '
        Me.lstBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstBox.Location = New System.Drawing.Point(98, 74)
        Me.lstBox.Name = "lstBox"
        Me.lstBox.Size = New System.Drawing.Size(390, 119)
        Me.lstBox.TabIndex = 15
        '
        'lblInstSel
        '
        Me.lblInstSel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblInstSel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstSel.ForeColor = System.Drawing.Color.Black
        Me.lblInstSel.Location = New System.Drawing.Point(97, 56)
        Me.lblInstSel.Name = "lblInstSel"
        Me.lblInstSel.Size = New System.Drawing.Size(432, 24)
        Me.lblInstSel.TabIndex = 14
        Me.lblInstSel.Text = "Please select the institution you belong to:"
        Me.lblInstSel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(7, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(522, 24)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "WebCT Institution Selection"
        '
        'pnlSection
        '
        Me.pnlSection.BackColor = System.Drawing.Color.White
        Me.pnlSection.Controls.Add(Me.lstCourses)
        Me.pnlSection.Controls.Add(Me.lblWarning2)
        Me.pnlSection.Controls.Add(Me.lblCourse)
        Me.pnlSection.Controls.Add(Me.Label3)
        Me.pnlSection.Location = New System.Drawing.Point(0, 0)
        Me.pnlSection.Name = "pnlSection"
        Me.pnlSection.Size = New System.Drawing.Size(550, 252)
        Me.pnlSection.TabIndex = 20
        '
        'lstCourses
        '
        Me.lstCourses.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstCourses.Location = New System.Drawing.Point(90, 73)
        Me.lstCourses.Name = "lstCourses"
        Me.lstCourses.Size = New System.Drawing.Size(393, 132)
        Me.lstCourses.TabIndex = 26
        '
        'lblWarning2
        '
        Me.lblWarning2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWarning2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning2.ForeColor = System.Drawing.Color.IndianRed
        Me.lblWarning2.Location = New System.Drawing.Point(93, 205)
        Me.lblWarning2.Name = "lblWarning2"
        Me.lblWarning2.Size = New System.Drawing.Size(389, 16)
        Me.lblWarning2.TabIndex = 25
        Me.lblWarning2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCourse
        '
        Me.lblCourse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblCourse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCourse.ForeColor = System.Drawing.Color.Black
        Me.lblCourse.Location = New System.Drawing.Point(90, 55)
        Me.lblCourse.Name = "lblCourse"
        Me.lblCourse.Size = New System.Drawing.Size(427, 24)
        Me.lblCourse.TabIndex = 23
        Me.lblCourse.Text = "Please select the course you wish to export to:"
        Me.lblCourse.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(7, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(523, 24)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "WebCT Course Selection"
        '
        'pnlSessions
        '
        Me.pnlSessions.BackColor = System.Drawing.Color.White
        Me.pnlSessions.Controls.Add(Me.lblWarning3)
        Me.pnlSessions.Controls.Add(Me.optBackup)
        Me.pnlSessions.Controls.Add(Me.lblStepChoice)
        Me.pnlSessions.Controls.Add(Me.optSessions)
        Me.pnlSessions.Controls.Add(Me.Label6)
        Me.pnlSessions.Controls.Add(Me.SessionView)
        Me.pnlSessions.Controls.Add(Me.BackupView)
        Me.pnlSessions.Controls.Add(Me.ToolBar5)
        Me.pnlSessions.Location = New System.Drawing.Point(0, 0)
        Me.pnlSessions.Name = "pnlSessions"
        Me.pnlSessions.Size = New System.Drawing.Size(587, 252)
        Me.pnlSessions.TabIndex = 21
        '
        'lblWarning3
        '
        Me.lblWarning3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWarning3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning3.ForeColor = System.Drawing.Color.IndianRed
        Me.lblWarning3.Location = New System.Drawing.Point(88, 234)
        Me.lblWarning3.Name = "lblWarning3"
        Me.lblWarning3.Size = New System.Drawing.Size(389, 16)
        Me.lblWarning3.TabIndex = 50
        Me.lblWarning3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'optBackup
        '
        Me.optBackup.BackColor = System.Drawing.Color.White
        Me.optBackup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optBackup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optBackup.Location = New System.Drawing.Point(372, 34)
        Me.optBackup.Name = "optBackup"
        Me.optBackup.Size = New System.Drawing.Size(173, 24)
        Me.optBackup.TabIndex = 44
        Me.optBackup.Text = "My Backup Session Files"
        Me.optBackup.UseVisualStyleBackColor = False
        '
        'lblStepChoice
        '
        Me.lblStepChoice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStepChoice.AutoSize = True
        Me.lblStepChoice.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStepChoice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lblStepChoice.Location = New System.Drawing.Point(109, 61)
        Me.lblStepChoice.Name = "lblStepChoice"
        Me.lblStepChoice.Size = New System.Drawing.Size(0, 13)
        Me.lblStepChoice.TabIndex = 47
        Me.lblStepChoice.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'optSessions
        '
        Me.optSessions.BackColor = System.Drawing.Color.White
        Me.optSessions.Checked = True
        Me.optSessions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optSessions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSessions.Location = New System.Drawing.Point(205, 34)
        Me.optSessions.Name = "optSessions"
        Me.optSessions.Size = New System.Drawing.Size(161, 24)
        Me.optSessions.TabIndex = 43
        Me.optSessions.TabStop = True
        Me.optSessions.Text = "My Session Files"
        Me.optSessions.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(7, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(392, 24)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "WebCT Session Selection"
        '
        'SessionView
        '
        Me.SessionView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SessionView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.SessionView.FullRowSelect = True
        Me.SessionView.HideSelection = False
        Me.SessionView.Location = New System.Drawing.Point(7, 60)
        Me.SessionView.Name = "SessionView"
        Me.SessionView.Size = New System.Drawing.Size(577, 173)
        Me.SessionView.TabIndex = 45
        Me.SessionView.UseCompatibleStateImageBehavior = False
        Me.SessionView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 380
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Date"
        Me.ColumnHeader2.Width = 135
        '
        'BackupView
        '
        Me.BackupView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BackupView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.BackupView.FullRowSelect = True
        Me.BackupView.Location = New System.Drawing.Point(7, 60)
        Me.BackupView.Name = "BackupView"
        Me.BackupView.Size = New System.Drawing.Size(538, 172)
        Me.BackupView.TabIndex = 46
        Me.BackupView.UseCompatibleStateImageBehavior = False
        Me.BackupView.View = System.Windows.Forms.View.Details
        Me.BackupView.Visible = False
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Name"
        Me.ColumnHeader3.Width = 376
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Date"
        Me.ColumnHeader4.Width = 135
        '
        'ToolBar5
        '
        Me.ToolBar5.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar5.AutoSize = False
        Me.ToolBar5.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton11, Me.ToolBarButton12})
        Me.ToolBar5.Divider = False
        Me.ToolBar5.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar5.DropDownArrows = True
        Me.ToolBar5.ImageList = Me.ImageList1
        Me.ToolBar5.Location = New System.Drawing.Point(8, 34)
        Me.ToolBar5.Name = "ToolBar5"
        Me.ToolBar5.ShowToolTips = True
        Me.ToolBar5.Size = New System.Drawing.Size(56, 29)
        Me.ToolBar5.TabIndex = 48
        '
        'ToolBarButton11
        '
        Me.ToolBarButton11.ImageIndex = 7
        Me.ToolBarButton11.Name = "ToolBarButton11"
        Me.ToolBarButton11.Tag = "Open Scheme"
        Me.ToolBarButton11.ToolTipText = "Import Session(s)"
        '
        'ToolBarButton12
        '
        Me.ToolBarButton12.ImageIndex = 6
        Me.ToolBarButton12.Name = "ToolBarButton12"
        Me.ToolBarButton12.Tag = "Delete Scheme"
        Me.ToolBarButton12.ToolTipText = "Delete Session"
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
        Me.ImageList1.Images.SetKeyName(12, "")
        Me.ImageList1.Images.SetKeyName(13, "")
        Me.ImageList1.Images.SetKeyName(14, "")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Multiselect = True
        '
        'pnlPreview
        '
        Me.pnlPreview.BackColor = System.Drawing.Color.White
        Me.pnlPreview.Controls.Add(Me.lblWarning4)
        Me.pnlPreview.Controls.Add(Me.txtMax)
        Me.pnlPreview.Controls.Add(Me.txtCol)
        Me.pnlPreview.Controls.Add(Me.chkReports)
        Me.pnlPreview.Controls.Add(Me.chkAddGrade)
        Me.pnlPreview.Controls.Add(Me.lstPreview)
        Me.pnlPreview.Controls.Add(Me.Label10)
        Me.pnlPreview.Controls.Add(Me.lblMax)
        Me.pnlPreview.Controls.Add(Me.lblCol)
        Me.pnlPreview.Location = New System.Drawing.Point(0, 0)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(550, 252)
        Me.pnlPreview.TabIndex = 22
        '
        'lblWarning4
        '
        Me.lblWarning4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWarning4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning4.ForeColor = System.Drawing.Color.IndianRed
        Me.lblWarning4.Location = New System.Drawing.Point(152, 235)
        Me.lblWarning4.Name = "lblWarning4"
        Me.lblWarning4.Size = New System.Drawing.Size(389, 16)
        Me.lblWarning4.TabIndex = 51
        Me.lblWarning4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtMax
        '
        Me.txtMax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMax.Enabled = False
        Me.txtMax.Location = New System.Drawing.Point(444, 193)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(100, 20)
        Me.txtMax.TabIndex = 21
        '
        'txtCol
        '
        Me.txtCol.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCol.Enabled = False
        Me.txtCol.Location = New System.Drawing.Point(165, 193)
        Me.txtCol.Name = "txtCol"
        Me.txtCol.Size = New System.Drawing.Size(154, 20)
        Me.txtCol.TabIndex = 20
        '
        'chkReports
        '
        Me.chkReports.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkReports.Location = New System.Drawing.Point(56, 211)
        Me.chkReports.Name = "chkReports"
        Me.chkReports.Size = New System.Drawing.Size(485, 38)
        Me.chkReports.TabIndex = 17
        Me.chkReports.Text = "Email individualized reports to students through WebCT"
        '
        'chkAddGrade
        '
        Me.chkAddGrade.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAddGrade.Location = New System.Drawing.Point(56, 173)
        Me.chkAddGrade.Name = "chkAddGrade"
        Me.chkAddGrade.Size = New System.Drawing.Size(473, 24)
        Me.chkAddGrade.TabIndex = 16
        Me.chkAddGrade.Text = "Add grades shown above to WebCT gradebook"
        '
        'lstPreview
        '
        Me.lstPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstPreview.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.WebCTID, Me.Name1, Me.Score})
        Me.lstPreview.FullRowSelect = True
        Me.lstPreview.HideSelection = False
        Me.lstPreview.Location = New System.Drawing.Point(21, 35)
        Me.lstPreview.Name = "lstPreview"
        Me.lstPreview.Size = New System.Drawing.Size(508, 136)
        Me.lstPreview.TabIndex = 15
        Me.lstPreview.UseCompatibleStateImageBehavior = False
        Me.lstPreview.View = System.Windows.Forms.View.Details
        '
        'WebCTID
        '
        Me.WebCTID.Text = "WebCT ID"
        Me.WebCTID.Width = 123
        '
        'Name1
        '
        Me.Name1.Text = "Name"
        Me.Name1.Width = 268
        '
        'Score
        '
        Me.Score.Text = "Score"
        Me.Score.Width = 91
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(7, 7)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(523, 24)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "WebCT Export Preview/Options"
        '
        'lblMax
        '
        Me.lblMax.Enabled = False
        Me.lblMax.Location = New System.Drawing.Point(325, 197)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(114, 23)
        Me.lblMax.TabIndex = 19
        Me.lblMax.Text = "Maximum Value:"
        '
        'lblCol
        '
        Me.lblCol.Enabled = False
        Me.lblCol.Location = New System.Drawing.Point(40, 197)
        Me.lblCol.Name = "lblCol"
        Me.lblCol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCol.Size = New System.Drawing.Size(119, 23)
        Me.lblCol.TabIndex = 18
        Me.lblCol.Text = "Column Header:"
        '
        'PBar
        '
        Me.PBar.Location = New System.Drawing.Point(119, 325)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(340, 13)
        Me.PBar.TabIndex = 23
        Me.PBar.Visible = False
        '
        'pnlOpts
        '
        Me.pnlOpts.BackColor = System.Drawing.Color.White
        Me.pnlOpts.Controls.Add(Me.GroupBox1)
        Me.pnlOpts.Controls.Add(Me.lblHeader)
        Me.pnlOpts.Location = New System.Drawing.Point(0, 0)
        Me.pnlOpts.Name = "pnlOpts"
        Me.pnlOpts.Size = New System.Drawing.Size(550, 252)
        Me.pnlOpts.TabIndex = 24
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdExp)
        Me.GroupBox1.Controls.Add(Me.rdImp)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(41, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(468, 149)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "What would you like to do?"
        '
        'rdExp
        '
        Me.rdExp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdExp.Location = New System.Drawing.Point(20, 84)
        Me.rdExp.Name = "rdExp"
        Me.rdExp.Size = New System.Drawing.Size(435, 24)
        Me.rdExp.TabIndex = 1
        Me.rdExp.Text = "Export Student Data to the WebCT Gradebook/Email Student Reports"
        '
        'rdImp
        '
        Me.rdImp.Checked = True
        Me.rdImp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdImp.Location = New System.Drawing.Point(20, 44)
        Me.rdImp.Name = "rdImp"
        Me.rdImp.Size = New System.Drawing.Size(435, 24)
        Me.rdImp.TabIndex = 0
        Me.rdImp.TabStop = True
        Me.rdImp.Text = "Import Participant Lists"
        '
        'lblHeader
        '
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblHeader.Location = New System.Drawing.Point(7, 7)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(392, 24)
        Me.lblHeader.TabIndex = 15
        Me.lblHeader.Text = "WebCT Wizard"
        '
        'pnlSectionImp
        '
        Me.pnlSectionImp.BackColor = System.Drawing.Color.White
        Me.pnlSectionImp.Controls.Add(Me.btnSelAll)
        Me.pnlSectionImp.Controls.Add(Me.btnDSelAll)
        Me.pnlSectionImp.Controls.Add(Me.lstSections)
        Me.pnlSectionImp.Controls.Add(Me.lblWarning5)
        Me.pnlSectionImp.Controls.Add(Me.lblImpSec)
        Me.pnlSectionImp.Controls.Add(Me.lblCourseHead)
        Me.pnlSectionImp.Location = New System.Drawing.Point(0, 0)
        Me.pnlSectionImp.Name = "pnlSectionImp"
        Me.pnlSectionImp.Size = New System.Drawing.Size(584, 291)
        Me.pnlSectionImp.TabIndex = 25
        '
        'btnSelAll
        '
        Me.btnSelAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelAll.Location = New System.Drawing.Point(386, 224)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.Size = New System.Drawing.Size(74, 24)
        Me.btnSelAll.TabIndex = 32
        Me.btnSelAll.Text = "Select All"
        Me.btnSelAll.UseVisualStyleBackColor = False
        '
        'btnDSelAll
        '
        Me.btnDSelAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnDSelAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDSelAll.Location = New System.Drawing.Point(467, 224)
        Me.btnDSelAll.Name = "btnDSelAll"
        Me.btnDSelAll.Size = New System.Drawing.Size(74, 24)
        Me.btnDSelAll.TabIndex = 31
        Me.btnDSelAll.TabStop = False
        Me.btnDSelAll.Text = "Deselect All"
        Me.btnDSelAll.UseVisualStyleBackColor = False
        '
        'lstSections
        '
        Me.lstSections.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstSections.Location = New System.Drawing.Point(90, 73)
        Me.lstSections.Name = "lstSections"
        Me.lstSections.Size = New System.Drawing.Size(451, 137)
        Me.lstSections.TabIndex = 30
        '
        'lblWarning5
        '
        Me.lblWarning5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWarning5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning5.ForeColor = System.Drawing.Color.IndianRed
        Me.lblWarning5.Location = New System.Drawing.Point(93, 210)
        Me.lblWarning5.Name = "lblWarning5"
        Me.lblWarning5.Size = New System.Drawing.Size(389, 16)
        Me.lblWarning5.TabIndex = 29
        Me.lblWarning5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblImpSec
        '
        Me.lblImpSec.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblImpSec.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImpSec.ForeColor = System.Drawing.Color.Black
        Me.lblImpSec.Location = New System.Drawing.Point(90, 55)
        Me.lblImpSec.Name = "lblImpSec"
        Me.lblImpSec.Size = New System.Drawing.Size(406, 24)
        Me.lblImpSec.TabIndex = 28
        Me.lblImpSec.Text = "Please select the course(s) you wish to import from:"
        Me.lblImpSec.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCourseHead
        '
        Me.lblCourseHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCourseHead.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblCourseHead.Location = New System.Drawing.Point(7, 7)
        Me.lblCourseHead.Name = "lblCourseHead"
        Me.lblCourseHead.Size = New System.Drawing.Size(501, 24)
        Me.lblCourseHead.TabIndex = 27
        Me.lblCourseHead.Text = "WebCT Course Selection"
        '
        'WebCTExp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(642, 348)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.pnlSectionImp)
        Me.Controls.Add(Me.pnlSection)
        Me.Controls.Add(Me.pnlInst)
        Me.Controls.Add(Me.pnlLogin)
        Me.Controls.Add(Me.pnlOpts)
        Me.Controls.Add(Me.pnlPreview)
        Me.Controls.Add(Me.pnlSessions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WebCTExp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DraleZa - WebCT Wizard"
        Me.pnlLogin.ResumeLayout(False)
        Me.pnlLogin.PerformLayout()
        Me.pnlInst.ResumeLayout(False)
        Me.pnlSection.ResumeLayout(False)
        Me.pnlSessions.ResumeLayout(False)
        Me.pnlSessions.PerformLayout()
        Me.pnlPreview.ResumeLayout(False)
        Me.pnlPreview.PerformLayout()
        Me.pnlOpts.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.pnlSectionImp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
