Partial Class EMMainWiz
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents pnlPage1 As System.Windows.Forms.Panel
    Friend WithEvents gbxTask As System.Windows.Forms.GroupBox
    Friend WithEvents rdExp As System.Windows.Forms.RadioButton
    Friend WithEvents rdImp As System.Windows.Forms.RadioButton
    Friend WithEvents lblInter As System.Windows.Forms.Label
    Friend WithEvents pnlPage2 As System.Windows.Forms.Panel
    Friend WithEvents lblBad As System.Windows.Forms.Label
    Friend WithEvents pass As System.Windows.Forms.TextBox
    Friend WithEvents uname As System.Windows.Forms.TextBox
    Friend WithEvents server As System.Windows.Forms.TextBox
    Friend WithEvents lblLogIn As System.Windows.Forms.Label
    Friend WithEvents lblPass As System.Windows.Forms.Label
    Friend WithEvents lblUName As System.Windows.Forms.Label
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents classList As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents pnlPage3 As System.Windows.Forms.Panel
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(EMMainWiz))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.pnlPage1 = New System.Windows.Forms.Panel
        Me.gbxTask = New System.Windows.Forms.GroupBox
        Me.rdExp = New System.Windows.Forms.RadioButton
        Me.rdImp = New System.Windows.Forms.RadioButton
        Me.lblInter = New System.Windows.Forms.Label
        Me.pnlPage2 = New System.Windows.Forms.Panel
        Me.lblBad = New System.Windows.Forms.Label
        Me.pass = New System.Windows.Forms.TextBox
        Me.uname = New System.Windows.Forms.TextBox
        Me.server = New System.Windows.Forms.TextBox
        Me.lblLogIn = New System.Windows.Forms.Label
        Me.lblPass = New System.Windows.Forms.Label
        Me.lblUName = New System.Windows.Forms.Label
        Me.lblServer = New System.Windows.Forms.Label
        Me.pnlPage3 = New System.Windows.Forms.Panel
        Me.classList = New System.Windows.Forms.ListView
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.pnlPage1.SuspendLayout()
        Me.gbxTask.SuspendLayout()
        Me.pnlPage2.SuspendLayout()
        Me.pnlPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(31, 242)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(56, 23)
        Me.btnCancel.TabIndex = 20
        Me.btnCancel.Text = "Cancel"
        '
        'btnBack
        '
        Me.btnBack.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnBack.BackColor = System.Drawing.SystemColors.Control
        Me.btnBack.Enabled = False
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(186, 242)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(56, 23)
        Me.btnBack.TabIndex = 19
        Me.btnBack.Text = "Back"
        '
        'btnNext
        '
        Me.btnNext.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnNext.BackColor = System.Drawing.SystemColors.Control
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(250, 242)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(56, 23)
        Me.btnNext.TabIndex = 18
        Me.btnNext.Text = "Next"
        '
        'pnlPage1
        '
        Me.pnlPage1.BackColor = System.Drawing.Color.White
        Me.pnlPage1.Controls.Add(Me.gbxTask)
        Me.pnlPage1.Controls.Add(Me.lblInter)
        Me.pnlPage1.Location = New System.Drawing.Point(0, 0)
        Me.pnlPage1.Name = "pnlPage1"
        Me.pnlPage1.Size = New System.Drawing.Size(282, 220)
        Me.pnlPage1.TabIndex = 21
        '
        'gbxTask
        '
        Me.gbxTask.Controls.Add(Me.rdExp)
        Me.gbxTask.Controls.Add(Me.rdImp)
        Me.gbxTask.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.gbxTask.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxTask.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.gbxTask.Location = New System.Drawing.Point(17, 86)
        Me.gbxTask.Name = "gbxTask"
        Me.gbxTask.Size = New System.Drawing.Size(248, 104)
        Me.gbxTask.TabIndex = 7
        Me.gbxTask.TabStop = False
        Me.gbxTask.Text = "Select a Task to Perform"
        '
        'rdExp
        '
        Me.rdExp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdExp.ForeColor = System.Drawing.Color.Black
        Me.rdExp.Location = New System.Drawing.Point(24, 56)
        Me.rdExp.Name = "rdExp"
        Me.rdExp.Size = New System.Drawing.Size(208, 24)
        Me.rdExp.TabIndex = 1
        Me.rdExp.Text = "License Code?"
        Me.rdExp.Visible = False
        '
        'rdImp
        '
        Me.rdImp.Checked = True
        Me.rdImp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdImp.ForeColor = System.Drawing.Color.Black
        Me.rdImp.Location = New System.Drawing.Point(24, 24)
        Me.rdImp.Name = "rdImp"
        Me.rdImp.Size = New System.Drawing.Size(200, 24)
        Me.rdImp.TabIndex = 0
        Me.rdImp.TabStop = True
        Me.rdImp.Text = "Import Participant List"
        '
        'lblInter
        '
        Me.lblInter.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblInter.Location = New System.Drawing.Point(24, 14)
        Me.lblInter.Name = "lblInter"
        Me.lblInter.Size = New System.Drawing.Size(222, 51)
        Me.lblInter.TabIndex = 6
        Me.lblInter.Text = "DraleZa - Enterprise Manager"
        Me.lblInter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlPage2
        '
        Me.pnlPage2.BackColor = System.Drawing.Color.White
        Me.pnlPage2.Controls.Add(Me.lblBad)
        Me.pnlPage2.Controls.Add(Me.pass)
        Me.pnlPage2.Controls.Add(Me.uname)
        Me.pnlPage2.Controls.Add(Me.server)
        Me.pnlPage2.Controls.Add(Me.lblLogIn)
        Me.pnlPage2.Controls.Add(Me.lblPass)
        Me.pnlPage2.Controls.Add(Me.lblUName)
        Me.pnlPage2.Controls.Add(Me.lblServer)
        Me.pnlPage2.Location = New System.Drawing.Point(0, 0)
        Me.pnlPage2.Name = "pnlPage2"
        Me.pnlPage2.Size = New System.Drawing.Size(282, 220)
        Me.pnlPage2.TabIndex = 22
        '
        'lblBad
        '
        Me.lblBad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBad.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBad.ForeColor = System.Drawing.Color.IndianRed
        Me.lblBad.Location = New System.Drawing.Point(45, 40)
        Me.lblBad.Name = "lblBad"
        Me.lblBad.Size = New System.Drawing.Size(192, 16)
        Me.lblBad.TabIndex = 27
        Me.lblBad.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pass
        '
        Me.pass.AutoSize = False
        Me.pass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.pass.Location = New System.Drawing.Point(109, 121)
        Me.pass.Name = "pass"
        Me.pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.pass.Size = New System.Drawing.Size(144, 24)
        Me.pass.TabIndex = 23
        Me.pass.Text = ""
        '
        'uname
        '
        Me.uname.AutoSize = False
        Me.uname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.uname.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uname.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.uname.Location = New System.Drawing.Point(109, 89)
        Me.uname.Name = "uname"
        Me.uname.Size = New System.Drawing.Size(144, 24)
        Me.uname.TabIndex = 22
        Me.uname.Text = ""
        '
        'server
        '
        Me.server.AutoSize = False
        Me.server.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.server.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.server.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.server.Location = New System.Drawing.Point(109, 58)
        Me.server.Name = "server"
        Me.server.Size = New System.Drawing.Size(144, 24)
        Me.server.TabIndex = 21
        Me.server.Text = ""
        '
        'lblLogIn
        '
        Me.lblLogIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogIn.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblLogIn.Location = New System.Drawing.Point(13, 10)
        Me.lblLogIn.Name = "lblLogIn"
        Me.lblLogIn.Size = New System.Drawing.Size(248, 24)
        Me.lblLogIn.TabIndex = 20
        Me.lblLogIn.Text = "Enterprise Manager Log-In"
        '
        'lblPass
        '
        Me.lblPass.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPass.ForeColor = System.Drawing.Color.Black
        Me.lblPass.Location = New System.Drawing.Point(13, 118)
        Me.lblPass.Name = "lblPass"
        Me.lblPass.Size = New System.Drawing.Size(99, 28)
        Me.lblPass.TabIndex = 26
        Me.lblPass.Text = "Password:"
        Me.lblPass.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUName
        '
        Me.lblUName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblUName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUName.ForeColor = System.Drawing.Color.Black
        Me.lblUName.Location = New System.Drawing.Point(13, 89)
        Me.lblUName.Name = "lblUName"
        Me.lblUName.Size = New System.Drawing.Size(96, 24)
        Me.lblUName.TabIndex = 25
        Me.lblUName.Text = "User Name:"
        Me.lblUName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblServer
        '
        Me.lblServer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblServer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServer.ForeColor = System.Drawing.Color.Black
        Me.lblServer.Location = New System.Drawing.Point(13, 58)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(96, 24)
        Me.lblServer.TabIndex = 24
        Me.lblServer.Text = "Server URL:"
        Me.lblServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlPage3
        '
        Me.pnlPage3.BackColor = System.Drawing.Color.White
        Me.pnlPage3.Controls.Add(Me.classList)
        Me.pnlPage3.Controls.Add(Me.Label1)
        Me.pnlPage3.Controls.Add(Me.Label2)
        Me.pnlPage3.Controls.Add(Me.Label14)
        Me.pnlPage3.Location = New System.Drawing.Point(0, 0)
        Me.pnlPage3.Name = "pnlPage3"
        Me.pnlPage3.Size = New System.Drawing.Size(283, 220)
        Me.pnlPage3.TabIndex = 29
        '
        'classList
        '
        Me.classList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.classList.CheckBoxes = True
        Me.classList.Location = New System.Drawing.Point(17, 79)
        Me.classList.Name = "classList"
        Me.classList.Size = New System.Drawing.Size(248, 80)
        Me.classList.TabIndex = 14
        Me.classList.View = System.Windows.Forms.View.List
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.IndianRed
        Me.Label1.Location = New System.Drawing.Point(84, 190)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 32)
        Me.Label1.TabIndex = 13
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(29, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 32)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Please check the classes you would like to import from the list below:"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(21, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(230, 52)
        Me.Label14.TabIndex = 11
        Me.Label14.Text = "Enterprise Manager Class Select"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EMMainWiz
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(310, 269)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.pnlPage2)
        Me.Controls.Add(Me.pnlPage1)
        Me.Controls.Add(Me.pnlPage3)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EMMainWiz"
        Me.Text = "DraleZa - Enterprise Manager"
        Me.pnlPage1.ResumeLayout(False)
        Me.gbxTask.ResumeLayout(False)
        Me.pnlPage2.ResumeLayout(False)
        Me.pnlPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
