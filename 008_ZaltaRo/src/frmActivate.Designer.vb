Partial Class frmActivate
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents pnlStep1 As System.Windows.Forms.Panel
    Friend WithEvents optPhone As System.Windows.Forms.RadioButton
    Friend WithEvents optOnline As System.Windows.Forms.RadioButton
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents pnlStep2 As System.Windows.Forms.Panel
    Friend WithEvents optPurchase As System.Windows.Forms.RadioButton
    Friend WithEvents optEvaluate As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents optAuthor As System.Windows.Forms.RadioButton
    Friend WithEvents pnlStep3 As System.Windows.Forms.Panel
    Friend WithEvents optDongle As System.Windows.Forms.RadioButton
    Friend WithEvents optCode As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblDongle As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtLC1 As System.Windows.Forms.TextBox
    Friend WithEvents txtLC2 As System.Windows.Forms.TextBox
    Friend WithEvents txtLC3 As System.Windows.Forms.TextBox
    Friend WithEvents txtLC4 As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtOrg As System.Windows.Forms.TextBox
    Friend WithEvents txtZip As System.Windows.Forms.TextBox
    Friend WithEvents lblPrivacy As System.Windows.Forms.Label
    Friend WithEvents pnlStep4 As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents pnlStep5 As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblEvaluate As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents lblKey As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtCountry As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtActivation As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cboDevice As System.Windows.Forms.ComboBox
    Friend WithEvents btnProxy As System.Windows.Forms.Button
    Friend WithEvents chkProxy As System.Windows.Forms.CheckBox
    Friend WithEvents lblStorageDevice As System.Windows.Forms.Label

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmActivate))
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.pnlStep1 = New System.Windows.Forms.Panel
        Me.lblStorageDevice = New System.Windows.Forms.Label
        Me.chkProxy = New System.Windows.Forms.CheckBox
        Me.cboDevice = New System.Windows.Forms.ComboBox
        Me.optPhone = New System.Windows.Forms.RadioButton
        Me.optOnline = New System.Windows.Forms.RadioButton
        Me.label1 = New System.Windows.Forms.Label
        Me.btnProxy = New System.Windows.Forms.Button
        Me.pnlStep2 = New System.Windows.Forms.Panel
        Me.lblEvaluate = New System.Windows.Forms.Label
        Me.optPurchase = New System.Windows.Forms.RadioButton
        Me.optAuthor = New System.Windows.Forms.RadioButton
        Me.optEvaluate = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlStep3 = New System.Windows.Forms.Panel
        Me.Label12 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtCountry = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtLC1 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtPhone = New System.Windows.Forms.TextBox
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.txtOrg = New System.Windows.Forms.TextBox
        Me.txtZip = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtLC2 = New System.Windows.Forms.TextBox
        Me.txtLC3 = New System.Windows.Forms.TextBox
        Me.txtLC4 = New System.Windows.Forms.TextBox
        Me.lblDongle = New System.Windows.Forms.Label
        Me.optCode = New System.Windows.Forms.RadioButton
        Me.optDongle = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblPrivacy = New System.Windows.Forms.Label
        Me.pnlStep4 = New System.Windows.Forms.Panel
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.pnlStep5 = New System.Windows.Forms.Panel
        Me.Label16 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtActivation = New System.Windows.Forms.TextBox
        Me.lblKey = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.lblCode = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlStep1.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.pnlStep3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlStep4.SuspendLayout()
        Me.pnlStep5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PBar
        '
        Me.PBar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.PBar.Location = New System.Drawing.Point(126, 349)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(176, 11)
        Me.PBar.TabIndex = 9
        Me.PBar.Value = 100
        Me.PBar.Visible = False
        '
        'pnlStep1
        '
        Me.pnlStep1.BackColor = System.Drawing.Color.White
        Me.pnlStep1.Controls.Add(Me.lblStorageDevice)
        Me.pnlStep1.Controls.Add(Me.chkProxy)
        Me.pnlStep1.Controls.Add(Me.cboDevice)
        Me.pnlStep1.Controls.Add(Me.optPhone)
        Me.pnlStep1.Controls.Add(Me.optOnline)
        Me.pnlStep1.Controls.Add(Me.label1)
        Me.pnlStep1.Controls.Add(Me.btnProxy)
        Me.pnlStep1.Location = New System.Drawing.Point(14, 0)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(458, 314)
        Me.pnlStep1.TabIndex = 7
        '
        'lblStorageDevice
        '
        Me.lblStorageDevice.BackColor = System.Drawing.Color.Transparent
        Me.lblStorageDevice.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblStorageDevice.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStorageDevice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblStorageDevice.Location = New System.Drawing.Point(16, 123)
        Me.lblStorageDevice.Name = "lblStorageDevice"
        Me.lblStorageDevice.Size = New System.Drawing.Size(439, 85)
        Me.lblStorageDevice.TabIndex = 14
        Me.lblStorageDevice.Text = "More than one storage device has been detected.  Please select the device you wi" & _
            "sh to save the license information to and be sure to keep the device plugged in " & _
            "throughout the activation process."
        Me.lblStorageDevice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblStorageDevice.Visible = False
        '
        'chkProxy
        '
        Me.chkProxy.AutoSize = True
        Me.chkProxy.Location = New System.Drawing.Point(19, 259)
        Me.chkProxy.Name = "chkProxy"
        Me.chkProxy.Size = New System.Drawing.Size(259, 17)
        Me.chkProxy.TabIndex = 16
        Me.chkProxy.Text = "I connect to the internet through a proxy server"
        Me.chkProxy.UseVisualStyleBackColor = True
        '
        'cboDevice
        '
        Me.cboDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDevice.Location = New System.Drawing.Point(48, 216)
        Me.cboDevice.Name = "cboDevice"
        Me.cboDevice.Size = New System.Drawing.Size(336, 21)
        Me.cboDevice.TabIndex = 15
        '
        'optPhone
        '
        Me.optPhone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optPhone.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPhone.Location = New System.Drawing.Point(64, 96)
        Me.optPhone.Name = "optPhone"
        Me.optPhone.Size = New System.Drawing.Size(391, 35)
        Me.optPhone.TabIndex = 2
        Me.optPhone.Text = "Activate License by Phone"
        '
        'optOnline
        '
        Me.optOnline.Checked = True
        Me.optOnline.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optOnline.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optOnline.Location = New System.Drawing.Point(64, 54)
        Me.optOnline.Name = "optOnline"
        Me.optOnline.Size = New System.Drawing.Size(391, 35)
        Me.optOnline.TabIndex = 1
        Me.optOnline.TabStop = True
        Me.optOnline.Text = "Activate License over the Web"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.label1.Location = New System.Drawing.Point(15, 8)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(308, 23)
        Me.label1.TabIndex = 0
        Me.label1.Text = "Please choose an activation method"
        '
        'btnProxy
        '
        Me.btnProxy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnProxy.Location = New System.Drawing.Point(38, 287)
        Me.btnProxy.Name = "btnProxy"
        Me.btnProxy.Size = New System.Drawing.Size(82, 24)
        Me.btnProxy.TabIndex = 55
        Me.btnProxy.Text = "Settings"
        Me.btnProxy.Visible = False
        '
        'pnlStep2
        '
        Me.pnlStep2.BackColor = System.Drawing.Color.White
        Me.pnlStep2.Controls.Add(Me.lblEvaluate)
        Me.pnlStep2.Controls.Add(Me.optPurchase)
        Me.pnlStep2.Controls.Add(Me.optAuthor)
        Me.pnlStep2.Controls.Add(Me.optEvaluate)
        Me.pnlStep2.Controls.Add(Me.Label2)
        Me.pnlStep2.Location = New System.Drawing.Point(15, 0)
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(432, 280)
        Me.pnlStep2.TabIndex = 8
        Me.pnlStep2.Visible = False
        '
        'lblEvaluate
        '
        Me.lblEvaluate.AutoSize = True
        Me.lblEvaluate.BackColor = System.Drawing.Color.Transparent
        Me.lblEvaluate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblEvaluate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEvaluate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblEvaluate.Location = New System.Drawing.Point(240, 112)
        Me.lblEvaluate.Name = "lblEvaluate"
        Me.lblEvaluate.Size = New System.Drawing.Size(138, 13)
        Me.lblEvaluate.TabIndex = 10
        Me.lblEvaluate.Text = "(What is evaluation mode?)"
        '
        'optPurchase
        '
        Me.optPurchase.Checked = True
        Me.optPurchase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optPurchase.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPurchase.Location = New System.Drawing.Point(40, 64)
        Me.optPurchase.Name = "optPurchase"
        Me.optPurchase.Size = New System.Drawing.Size(406, 32)
        Me.optPurchase.TabIndex = 6
        Me.optPurchase.TabStop = True
        Me.optPurchase.Text = "I have purchased a license of DraleZa"
        '
        'optAuthor
        '
        Me.optAuthor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAuthor.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAuthor.Location = New System.Drawing.Point(40, 144)
        Me.optAuthor.Name = "optAuthor"
        Me.optAuthor.Size = New System.Drawing.Size(403, 32)
        Me.optAuthor.TabIndex = 8
        Me.optAuthor.Text = "I only want to author content or generate reports from this computer"
        '
        'optEvaluate
        '
        Me.optEvaluate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optEvaluate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optEvaluate.Location = New System.Drawing.Point(40, 104)
        Me.optEvaluate.Name = "optEvaluate"
        Me.optEvaluate.Size = New System.Drawing.Size(403, 32)
        Me.optEvaluate.TabIndex = 7
        Me.optEvaluate.Text = "I want to evaluate DraleZa"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(15, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(211, 23)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Please choose an option"
        '
        'pnlStep3
        '
        Me.pnlStep3.BackColor = System.Drawing.Color.White
        Me.pnlStep3.Controls.Add(Me.Label12)
        Me.pnlStep3.Controls.Add(Me.GroupBox1)
        Me.pnlStep3.Controls.Add(Me.lblDongle)
        Me.pnlStep3.Controls.Add(Me.optCode)
        Me.pnlStep3.Controls.Add(Me.optDongle)
        Me.pnlStep3.Controls.Add(Me.Label3)
        Me.pnlStep3.Controls.Add(Me.lblPrivacy)
        Me.pnlStep3.Location = New System.Drawing.Point(15, 0)
        Me.pnlStep3.Name = "pnlStep3"
        Me.pnlStep3.Size = New System.Drawing.Size(432, 280)
        Me.pnlStep3.TabIndex = 9
        Me.pnlStep3.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(40, 264)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(116, 13)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "(All fields are required)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtCountry)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.txtLC1)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txtName)
        Me.GroupBox1.Controls.Add(Me.txtPhone)
        Me.GroupBox1.Controls.Add(Me.txtEmail)
        Me.GroupBox1.Controls.Add(Me.txtOrg)
        Me.GroupBox1.Controls.Add(Me.txtZip)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtLC2)
        Me.GroupBox1.Controls.Add(Me.txtLC3)
        Me.GroupBox1.Controls.Add(Me.txtLC4)
        Me.GroupBox1.Location = New System.Drawing.Point(40, 76)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(384, 188)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        '
        'txtCountry
        '
        Me.txtCountry.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCountry.Location = New System.Drawing.Point(120, 160)
        Me.txtCountry.Name = "txtCountry"
        Me.txtCountry.Size = New System.Drawing.Size(248, 21)
        Me.txtCountry.TabIndex = 20
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 162)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(50, 13)
        Me.Label17.TabIndex = 20
        Me.Label17.Text = "Country:"
        '
        'txtLC1
        '
        Me.txtLC1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLC1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLC1.Location = New System.Drawing.Point(120, 16)
        Me.txtLC1.MaxLength = 4
        Me.txtLC1.Name = "txtLC1"
        Me.txtLC1.Size = New System.Drawing.Size(56, 21)
        Me.txtLC1.TabIndex = 11
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 19)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(74, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "License Code:"
        '
        'txtName
        '
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtName.Location = New System.Drawing.Point(120, 40)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(248, 21)
        Me.txtName.TabIndex = 15
        '
        'txtPhone
        '
        Me.txtPhone.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPhone.Location = New System.Drawing.Point(120, 64)
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(248, 21)
        Me.txtPhone.TabIndex = 16
        '
        'txtEmail
        '
        Me.txtEmail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEmail.Location = New System.Drawing.Point(120, 88)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(248, 21)
        Me.txtEmail.TabIndex = 17
        '
        'txtOrg
        '
        Me.txtOrg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOrg.Location = New System.Drawing.Point(120, 112)
        Me.txtOrg.Name = "txtOrg"
        Me.txtOrg.Size = New System.Drawing.Size(248, 21)
        Me.txtOrg.TabIndex = 18
        '
        'txtZip
        '
        Me.txtZip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtZip.Location = New System.Drawing.Point(120, 136)
        Me.txtZip.Name = "txtZip"
        Me.txtZip.Size = New System.Drawing.Size(248, 21)
        Me.txtZip.TabIndex = 19
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 138)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(86, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Zip/Postal Code:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 114)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 13)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Organization:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 90)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Email:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 66)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Phone:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Name: "
        '
        'txtLC2
        '
        Me.txtLC2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLC2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLC2.Location = New System.Drawing.Point(184, 16)
        Me.txtLC2.MaxLength = 4
        Me.txtLC2.Name = "txtLC2"
        Me.txtLC2.Size = New System.Drawing.Size(56, 21)
        Me.txtLC2.TabIndex = 12
        '
        'txtLC3
        '
        Me.txtLC3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLC3.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLC3.Location = New System.Drawing.Point(248, 16)
        Me.txtLC3.MaxLength = 4
        Me.txtLC3.Name = "txtLC3"
        Me.txtLC3.Size = New System.Drawing.Size(56, 21)
        Me.txtLC3.TabIndex = 13
        '
        'txtLC4
        '
        Me.txtLC4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLC4.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLC4.Location = New System.Drawing.Point(312, 16)
        Me.txtLC4.MaxLength = 4
        Me.txtLC4.Name = "txtLC4"
        Me.txtLC4.Size = New System.Drawing.Size(56, 21)
        Me.txtLC4.TabIndex = 14
        '
        'lblDongle
        '
        Me.lblDongle.AutoSize = True
        Me.lblDongle.BackColor = System.Drawing.Color.Transparent
        Me.lblDongle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblDongle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDongle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblDongle.Location = New System.Drawing.Point(260, 62)
        Me.lblDongle.Name = "lblDongle"
        Me.lblDongle.Size = New System.Drawing.Size(100, 13)
        Me.lblDongle.TabIndex = 9
        Me.lblDongle.Text = "(What is a dongle?)"
        '
        'optCode
        '
        Me.optCode.Checked = True
        Me.optCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCode.Location = New System.Drawing.Point(40, 39)
        Me.optCode.Name = "optCode"
        Me.optCode.Size = New System.Drawing.Size(427, 24)
        Me.optCode.TabIndex = 9
        Me.optCode.TabStop = True
        Me.optCode.Text = "I have a 16 character license code"
        '
        'optDongle
        '
        Me.optDongle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDongle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDongle.Location = New System.Drawing.Point(40, 58)
        Me.optDongle.Name = "optDongle"
        Me.optDongle.Size = New System.Drawing.Size(427, 24)
        Me.optDongle.TabIndex = 10
        Me.optDongle.Text = "I have a dongle"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(15, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(333, 23)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Please fill out the following information"
        '
        'lblPrivacy
        '
        Me.lblPrivacy.AutoSize = True
        Me.lblPrivacy.BackColor = System.Drawing.Color.Transparent
        Me.lblPrivacy.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblPrivacy.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrivacy.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblPrivacy.Location = New System.Drawing.Point(260, 263)
        Me.lblPrivacy.Name = "lblPrivacy"
        Me.lblPrivacy.Size = New System.Drawing.Size(109, 13)
        Me.lblPrivacy.TabIndex = 11
        Me.lblPrivacy.Text = "(Privacy Information)"
        '
        'pnlStep4
        '
        Me.pnlStep4.BackColor = System.Drawing.Color.White
        Me.pnlStep4.Controls.Add(Me.Label18)
        Me.pnlStep4.Controls.Add(Me.Label19)
        Me.pnlStep4.Controls.Add(Me.Label10)
        Me.pnlStep4.Location = New System.Drawing.Point(15, 0)
        Me.pnlStep4.Name = "pnlStep4"
        Me.pnlStep4.Size = New System.Drawing.Size(458, 314)
        Me.pnlStep4.TabIndex = 10
        Me.pnlStep4.Visible = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(158, 264)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(184, 13)
        Me.Label18.TabIndex = 9
        Me.Label18.Text = "Click ""Finish"" to activate DraleZa"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Black
        Me.Label19.Image = CType(resources.GetObject("Label19.Image"), System.Drawing.Image)
        Me.Label19.Location = New System.Drawing.Point(24, 88)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(384, 104)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "Welcome to the future of group interactivity. Thank you for taking the time to act" & _
            "ivate DraleZa."
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label10.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label10.Location = New System.Drawing.Point(15, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(261, 23)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Activate License over the Web"
        '
        'pnlStep5
        '
        Me.pnlStep5.BackColor = System.Drawing.Color.White
        Me.pnlStep5.Controls.Add(Me.Label16)
        Me.pnlStep5.Controls.Add(Me.GroupBox2)
        Me.pnlStep5.Controls.Add(Me.lblKey)
        Me.pnlStep5.Controls.Add(Me.Label15)
        Me.pnlStep5.Controls.Add(Me.lblCode)
        Me.pnlStep5.Controls.Add(Me.Label13)
        Me.pnlStep5.Controls.Add(Me.Label11)
        Me.pnlStep5.Controls.Add(Me.Label14)
        Me.pnlStep5.Location = New System.Drawing.Point(15, 0)
        Me.pnlStep5.Name = "pnlStep5"
        Me.pnlStep5.Size = New System.Drawing.Size(432, 280)
        Me.pnlStep5.TabIndex = 11
        Me.pnlStep5.Visible = False
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(22, 267)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(448, 16)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "Once you enter the Activation Code click ""Finish"" to activate DraleZa"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtActivation)
        Me.GroupBox2.Location = New System.Drawing.Point(147, 200)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(136, 48)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Activation Code"
        '
        'txtActivation
        '
        Me.txtActivation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtActivation.Location = New System.Drawing.Point(8, 16)
        Me.txtActivation.MaxLength = 20
        Me.txtActivation.Name = "txtActivation"
        Me.txtActivation.Size = New System.Drawing.Size(120, 21)
        Me.txtActivation.TabIndex = 13
        '
        'lblKey
        '
        Me.lblKey.AutoSize = True
        Me.lblKey.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKey.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblKey.Location = New System.Drawing.Point(144, 176)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(0, 16)
        Me.lblKey.TabIndex = 4
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(56, 176)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(227, 21)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Key Code:"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblCode.Location = New System.Drawing.Point(144, 152)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(0, 16)
        Me.lblCode.TabIndex = 2
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(56, 152)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(227, 21)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "License Code:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(15, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(226, 23)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Activate License by Phone"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Image = CType(resources.GetObject("Label14.Image"), System.Drawing.Image)
        Me.Label14.Location = New System.Drawing.Point(24, 54)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(384, 88)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "To activate DraleZa by telephone, call 555.555.0100.  You will be required t" & _
            "o have the License Code and Key Code below."
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNext
        '
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(411, 341)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(74, 24)
        Me.btnNext.TabIndex = 42
        Me.btnNext.Text = "Next"
        '
        'btnBack
        '
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(331, 341)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(74, 24)
        Me.btnBack.TabIndex = 41
        Me.btnBack.Text = "Back"
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(25, 341)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 43
        Me.btnCancel.Text = "Cancel"
        '
        'frmActivate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(494, 369)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.pnlStep1)
        Me.Controls.Add(Me.pnlStep4)
        Me.Controls.Add(Me.pnlStep3)
        Me.Controls.Add(Me.pnlStep2)
        Me.Controls.Add(Me.pnlStep5)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmActivate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DraleZa - Activate License"
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep1.PerformLayout()
        Me.pnlStep2.ResumeLayout(False)
        Me.pnlStep2.PerformLayout()
        Me.pnlStep3.ResumeLayout(False)
        Me.pnlStep3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlStep4.ResumeLayout(False)
        Me.pnlStep4.PerformLayout()
        Me.pnlStep5.ResumeLayout(False)
        Me.pnlStep5.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
