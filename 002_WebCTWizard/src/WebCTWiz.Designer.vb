Partial Class WebCTWiz
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents server As System.Windows.Forms.TextBox
    Friend WithEvents port As System.Windows.Forms.TextBox
    Friend WithEvents uname As System.Windows.Forms.TextBox
    Friend WithEvents pass As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents classD As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ls10 As System.Windows.Forms.Label
    Friend WithEvents mValue As System.Windows.Forms.TextBox
    Friend WithEvents colName As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents panel3 As System.Windows.Forms.Panel
    Friend WithEvents classList As System.Windows.Forms.ListView
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents txtFN As System.Windows.Forms.TextBox
    Friend WithEvents lblFN As System.Windows.Forms.Label
    Friend WithEvents btnFN As System.Windows.Forms.Button
    Friend WithEvents checkSSL As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WebCTWiz))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.server = New System.Windows.Forms.TextBox
        Me.checkSSL = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.pass = New System.Windows.Forms.TextBox
        Me.uname = New System.Windows.Forms.TextBox
        Me.port = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.panel3 = New System.Windows.Forms.Panel
        Me.btnFN = New System.Windows.Forms.Button
        Me.txtFN = New System.Windows.Forms.TextBox
        Me.lblFN = New System.Windows.Forms.Label
        Me.classList = New System.Windows.Forms.ListView
        Me.Label12 = New System.Windows.Forms.Label
        Me.colName = New System.Windows.Forms.TextBox
        Me.mValue = New System.Windows.Forms.TextBox
        Me.ls10 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.classD = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(448, 180)
        Me.Panel1.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 56)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(424, 120)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select a Task to Perform"
        '
        'RadioButton2
        '
        Me.RadioButton2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton2.ForeColor = System.Drawing.Color.Black
        Me.RadioButton2.Location = New System.Drawing.Point(136, 56)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(208, 24)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "Export Grade Data"
        '
        'RadioButton1
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton1.ForeColor = System.Drawing.Color.Black
        Me.RadioButton1.Location = New System.Drawing.Point(136, 24)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(200, 24)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Import Participant List"
        '
        'RadioButton3
        '
        Me.RadioButton3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton3.ForeColor = System.Drawing.Color.Black
        Me.RadioButton3.Location = New System.Drawing.Point(136, 88)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(208, 24)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Text = "Upload Student List"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(24, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(408, 24)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "WebCT Interface"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.server)
        Me.Panel2.Controls.Add(Me.checkSSL)
        Me.Panel2.Controls.Add(Me.Label11)
        Me.Panel2.Controls.Add(Me.pass)
        Me.Panel2.Controls.Add(Me.uname)
        Me.Panel2.Controls.Add(Me.port)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(531, 179)
        Me.Panel2.TabIndex = 4
        Me.Panel2.Visible = False
        '
        'server
        '
        Me.server.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.server.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.server.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.server.Location = New System.Drawing.Point(178, 48)
        Me.server.Name = "server"
        Me.server.Size = New System.Drawing.Size(338, 21)
        Me.server.TabIndex = 3
        '
        'checkSSL
        '
        Me.checkSSL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkSSL.Location = New System.Drawing.Point(299, 24)
        Me.checkSSL.Name = "checkSSL"
        Me.checkSSL.Size = New System.Drawing.Size(232, 24)
        Me.checkSSL.TabIndex = 12
        Me.checkSSL.Text = "Using SSL Encryption"
        '
        'Label11
        '
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.IndianRed
        Me.Label11.Location = New System.Drawing.Point(96, 32)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(192, 16)
        Me.Label11.TabIndex = 11
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pass
        '
        Me.pass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.pass.Location = New System.Drawing.Point(178, 144)
        Me.pass.Name = "pass"
        Me.pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.pass.Size = New System.Drawing.Size(338, 21)
        Me.pass.TabIndex = 6
        '
        'uname
        '
        Me.uname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.uname.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uname.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.uname.Location = New System.Drawing.Point(178, 112)
        Me.uname.Name = "uname"
        Me.uname.Size = New System.Drawing.Size(338, 21)
        Me.uname.TabIndex = 5
        '
        'port
        '
        Me.port.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.port.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.port.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.port.Location = New System.Drawing.Point(178, 80)
        Me.port.Name = "port"
        Me.port.Size = New System.Drawing.Size(338, 21)
        Me.port.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(24, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(392, 24)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "WebCT Log-In"
        '
        'Label9
        '
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(8, 140)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(164, 28)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Password:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(8, 112)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(164, 24)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "User Name:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(8, 78)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(164, 24)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Port Number:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(8, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(164, 24)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Server Name (IP):"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panel3
        '
        Me.panel3.BackColor = System.Drawing.Color.White
        Me.panel3.Controls.Add(Me.btnFN)
        Me.panel3.Controls.Add(Me.txtFN)
        Me.panel3.Controls.Add(Me.lblFN)
        Me.panel3.Controls.Add(Me.classList)
        Me.panel3.Controls.Add(Me.Label12)
        Me.panel3.Controls.Add(Me.colName)
        Me.panel3.Controls.Add(Me.mValue)
        Me.panel3.Controls.Add(Me.ls10)
        Me.panel3.Controls.Add(Me.Label14)
        Me.panel3.Controls.Add(Me.classD)
        Me.panel3.Controls.Add(Me.Label10)
        Me.panel3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panel3.Location = New System.Drawing.Point(0, 0)
        Me.panel3.Name = "panel3"
        Me.panel3.Size = New System.Drawing.Size(448, 180)
        Me.panel3.TabIndex = 11
        Me.panel3.Visible = False
        '
        'btnFN
        '
        Me.btnFN.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnFN.Location = New System.Drawing.Point(384, 136)
        Me.btnFN.Name = "btnFN"
        Me.btnFN.Size = New System.Drawing.Size(24, 21)
        Me.btnFN.TabIndex = 13
        Me.btnFN.Text = "..."
        Me.btnFN.UseVisualStyleBackColor = False
        Me.btnFN.Visible = False
        '
        'txtFN
        '
        Me.txtFN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFN.Location = New System.Drawing.Point(120, 136)
        Me.txtFN.Name = "txtFN"
        Me.txtFN.ReadOnly = True
        Me.txtFN.Size = New System.Drawing.Size(256, 21)
        Me.txtFN.TabIndex = 11
        Me.txtFN.Visible = False
        '
        'lblFN
        '
        Me.lblFN.Location = New System.Drawing.Point(8, 140)
        Me.lblFN.Name = "lblFN"
        Me.lblFN.Size = New System.Drawing.Size(120, 16)
        Me.lblFN.TabIndex = 12
        Me.lblFN.Text = "Select a file to upload:"
        Me.lblFN.Visible = False
        '
        'classList
        '
        Me.classList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.classList.CheckBoxes = True
        Me.classList.Location = New System.Drawing.Point(8, 48)
        Me.classList.Name = "classList"
        Me.classList.Size = New System.Drawing.Size(432, 80)
        Me.classList.TabIndex = 10
        Me.classList.UseCompatibleStateImageBehavior = False
        Me.classList.View = System.Windows.Forms.View.List
        '
        'Label12
        '
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(232, 136)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(160, 16)
        Me.Label12.TabIndex = 9
        Me.Label12.Text = "Maximum Value for Column:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label12.Visible = False
        '
        'colName
        '
        Me.colName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.colName.Location = New System.Drawing.Point(96, 136)
        Me.colName.Name = "colName"
        Me.colName.Size = New System.Drawing.Size(120, 21)
        Me.colName.TabIndex = 7
        Me.colName.Visible = False
        '
        'mValue
        '
        Me.mValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mValue.Location = New System.Drawing.Point(392, 136)
        Me.mValue.Name = "mValue"
        Me.mValue.Size = New System.Drawing.Size(48, 21)
        Me.mValue.TabIndex = 6
        Me.mValue.Visible = False
        '
        'ls10
        '
        Me.ls10.BackColor = System.Drawing.Color.White
        Me.ls10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ls10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ls10.ForeColor = System.Drawing.Color.IndianRed
        Me.ls10.Location = New System.Drawing.Point(232, 152)
        Me.ls10.Name = "ls10"
        Me.ls10.Size = New System.Drawing.Size(200, 32)
        Me.ls10.TabIndex = 5
        Me.ls10.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(24, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(432, 24)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "WebCT Class Select"
        '
        'classD
        '
        Me.classD.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.classD.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.classD.ForeColor = System.Drawing.Color.Black
        Me.classD.Location = New System.Drawing.Point(24, 32)
        Me.classD.Name = "classD"
        Me.classD.Size = New System.Drawing.Size(400, 32)
        Me.classD.TabIndex = 3
        Me.classD.Text = "Please check the classes you would like to import from the list below:"
        '
        'Label10
        '
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(8, 136)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(128, 16)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Column Name:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label10.Visible = False
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.SystemColors.Control
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(468, 216)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(74, 24)
        Me.btnNext.TabIndex = 12
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnBack
        '
        Me.btnBack.BackColor = System.Drawing.SystemColors.Control
        Me.btnBack.Enabled = False
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(379, 216)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(74, 24)
        Me.btnBack.TabIndex = 13
        Me.btnBack.Text = "Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(23, 216)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'WebCTWiz
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(571, 244)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.panel3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WebCTWiz"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WebCT Wizard"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.panel3.ResumeLayout(False)
        Me.panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
