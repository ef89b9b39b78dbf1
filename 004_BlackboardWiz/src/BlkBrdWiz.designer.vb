<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BlkBrdWiz
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BlkBrdWiz))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.pnlPage1 = New System.Windows.Forms.Panel
        Me.gbxTask = New System.Windows.Forms.GroupBox
        Me.rdExp = New System.Windows.Forms.RadioButton
        Me.rdImp = New System.Windows.Forms.RadioButton
        Me.lblInter = New System.Windows.Forms.Label
        Me.pnlPage2 = New System.Windows.Forms.Panel
        Me.pass = New System.Windows.Forms.TextBox
        Me.uname = New System.Windows.Forms.TextBox
        Me.server = New System.Windows.Forms.TextBox
        Me.lblLogIn = New System.Windows.Forms.Label
        Me.lblPass = New System.Windows.Forms.Label
        Me.lblUName = New System.Windows.Forms.Label
        Me.lblServer = New System.Windows.Forms.Label
        Me.lblBad = New System.Windows.Forms.Label
        Me.pnlPage3 = New System.Windows.Forms.Panel
        Me.ls10 = New System.Windows.Forms.Label
        Me.lblClass = New System.Windows.Forms.Label
        Me.cbxFields = New System.Windows.Forms.ComboBox
        Me.txtCourse = New System.Windows.Forms.ComboBox
        Me.lblFields = New System.Windows.Forms.Label
        Me.classD = New System.Windows.Forms.Label
        Me.mValue = New System.Windows.Forms.TextBox
        Me.lblMax = New System.Windows.Forms.Label
        Me.colName = New System.Windows.Forms.TextBox
        Me.lblCol = New System.Windows.Forms.Label
        Me.pnlPage1.SuspendLayout()
        Me.gbxTask.SuspendLayout()
        Me.pnlPage2.SuspendLayout()
        Me.pnlPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(23, 216)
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
        Me.btnBack.Location = New System.Drawing.Point(379, 216)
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
        Me.btnNext.Location = New System.Drawing.Point(468, 216)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(74, 24)
        Me.btnNext.TabIndex = 15
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'pnlPage1
        '
        Me.pnlPage1.BackColor = System.Drawing.Color.White
        Me.pnlPage1.Controls.Add(Me.gbxTask)
        Me.pnlPage1.Controls.Add(Me.lblInter)
        Me.pnlPage1.Location = New System.Drawing.Point(1, 0)
        Me.pnlPage1.Name = "pnlPage1"
        Me.pnlPage1.Size = New System.Drawing.Size(448, 180)
        Me.pnlPage1.TabIndex = 18
        Me.pnlPage1.Visible = False
        '
        'gbxTask
        '
        Me.gbxTask.Controls.Add(Me.rdExp)
        Me.gbxTask.Controls.Add(Me.rdImp)
        Me.gbxTask.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.gbxTask.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxTask.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.gbxTask.Location = New System.Drawing.Point(9, 67)
        Me.gbxTask.Name = "gbxTask"
        Me.gbxTask.Size = New System.Drawing.Size(429, 104)
        Me.gbxTask.TabIndex = 5
        Me.gbxTask.TabStop = False
        Me.gbxTask.Text = "Select a Task to Perform"
        '
        'rdExp
        '
        Me.rdExp.Enabled = False
        Me.rdExp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdExp.ForeColor = System.Drawing.Color.Black
        Me.rdExp.Location = New System.Drawing.Point(24, 56)
        Me.rdExp.Name = "rdExp"
        Me.rdExp.Size = New System.Drawing.Size(208, 24)
        Me.rdExp.TabIndex = 1
        Me.rdExp.Text = "Export Grade Data"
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
        Me.lblInter.Location = New System.Drawing.Point(14, 11)
        Me.lblInter.Name = "lblInter"
        Me.lblInter.Size = New System.Drawing.Size(248, 24)
        Me.lblInter.TabIndex = 4
        Me.lblInter.Text = "Blackboard Interface"
        '
        'pnlPage2
        '
        Me.pnlPage2.BackColor = System.Drawing.Color.White
        Me.pnlPage2.Controls.Add(Me.pass)
        Me.pnlPage2.Controls.Add(Me.uname)
        Me.pnlPage2.Controls.Add(Me.server)
        Me.pnlPage2.Controls.Add(Me.lblLogIn)
        Me.pnlPage2.Controls.Add(Me.lblPass)
        Me.pnlPage2.Controls.Add(Me.lblUName)
        Me.pnlPage2.Controls.Add(Me.lblServer)
        Me.pnlPage2.Controls.Add(Me.lblBad)
        Me.pnlPage2.Location = New System.Drawing.Point(1, 0)
        Me.pnlPage2.Name = "pnlPage2"
        Me.pnlPage2.Size = New System.Drawing.Size(531, 179)
        Me.pnlPage2.TabIndex = 19
        '
        'pass
        '
        Me.pass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.pass.Location = New System.Drawing.Point(178, 126)
        Me.pass.Name = "pass"
        Me.pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.pass.Size = New System.Drawing.Size(338, 21)
        Me.pass.TabIndex = 15
        '
        'uname
        '
        Me.uname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.uname.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uname.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.uname.Location = New System.Drawing.Point(178, 96)
        Me.uname.Name = "uname"
        Me.uname.Size = New System.Drawing.Size(338, 21)
        Me.uname.TabIndex = 14
        '
        'server
        '
        Me.server.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.server.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.server.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.server.Location = New System.Drawing.Point(178, 66)
        Me.server.Name = "server"
        Me.server.Size = New System.Drawing.Size(338, 21)
        Me.server.TabIndex = 13
        '
        'lblLogIn
        '
        Me.lblLogIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogIn.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblLogIn.Location = New System.Drawing.Point(13, 8)
        Me.lblLogIn.Name = "lblLogIn"
        Me.lblLogIn.Size = New System.Drawing.Size(515, 24)
        Me.lblLogIn.TabIndex = 12
        Me.lblLogIn.Text = "Blackboard Log-In"
        '
        'lblPass
        '
        Me.lblPass.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPass.ForeColor = System.Drawing.Color.Black
        Me.lblPass.Location = New System.Drawing.Point(22, 125)
        Me.lblPass.Name = "lblPass"
        Me.lblPass.Size = New System.Drawing.Size(155, 24)
        Me.lblPass.TabIndex = 18
        Me.lblPass.Text = "Password:"
        Me.lblPass.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUName
        '
        Me.lblUName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblUName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUName.ForeColor = System.Drawing.Color.Black
        Me.lblUName.Location = New System.Drawing.Point(22, 96)
        Me.lblUName.Name = "lblUName"
        Me.lblUName.Size = New System.Drawing.Size(155, 24)
        Me.lblUName.TabIndex = 17
        Me.lblUName.Text = "User Name:"
        Me.lblUName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblServer
        '
        Me.lblServer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblServer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServer.ForeColor = System.Drawing.Color.Black
        Me.lblServer.Location = New System.Drawing.Point(22, 65)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(155, 24)
        Me.lblServer.TabIndex = 16
        Me.lblServer.Text = "Server Name (IP):"
        Me.lblServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBad
        '
        Me.lblBad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBad.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBad.ForeColor = System.Drawing.Color.IndianRed
        Me.lblBad.Location = New System.Drawing.Point(175, 47)
        Me.lblBad.Name = "lblBad"
        Me.lblBad.Size = New System.Drawing.Size(341, 16)
        Me.lblBad.TabIndex = 19
        Me.lblBad.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlPage3
        '
        Me.pnlPage3.BackColor = System.Drawing.Color.White
        Me.pnlPage3.Controls.Add(Me.ls10)
        Me.pnlPage3.Controls.Add(Me.lblClass)
        Me.pnlPage3.Controls.Add(Me.cbxFields)
        Me.pnlPage3.Controls.Add(Me.txtCourse)
        Me.pnlPage3.Controls.Add(Me.lblFields)
        Me.pnlPage3.Controls.Add(Me.classD)
        Me.pnlPage3.Controls.Add(Me.mValue)
        Me.pnlPage3.Controls.Add(Me.lblMax)
        Me.pnlPage3.Controls.Add(Me.colName)
        Me.pnlPage3.Controls.Add(Me.lblCol)
        Me.pnlPage3.Location = New System.Drawing.Point(1, 1)
        Me.pnlPage3.Name = "pnlPage3"
        Me.pnlPage3.Size = New System.Drawing.Size(448, 179)
        Me.pnlPage3.TabIndex = 20
        Me.pnlPage3.Visible = False
        '
        'ls10
        '
        Me.ls10.BackColor = System.Drawing.Color.White
        Me.ls10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ls10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ls10.ForeColor = System.Drawing.Color.IndianRed
        Me.ls10.Location = New System.Drawing.Point(198, 139)
        Me.ls10.Name = "ls10"
        Me.ls10.Size = New System.Drawing.Size(250, 39)
        Me.ls10.TabIndex = 12
        Me.ls10.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblClass
        '
        Me.lblClass.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblClass.Location = New System.Drawing.Point(2, -1)
        Me.lblClass.Name = "lblClass"
        Me.lblClass.Size = New System.Drawing.Size(248, 24)
        Me.lblClass.TabIndex = 10
        Me.lblClass.Text = "Blackboard Class Select"
        '
        'cbxFields
        '
        Me.cbxFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFields.Items.AddRange(New Object() {"Company", "Job Title", "Department", "Country", "Website", "Home Phone", "Work Phone", "Work Fax", "Mobile Phone"})
        Me.cbxFields.Location = New System.Drawing.Point(16, 105)
        Me.cbxFields.Name = "cbxFields"
        Me.cbxFields.Size = New System.Drawing.Size(300, 21)
        Me.cbxFields.TabIndex = 32
        Me.cbxFields.Visible = False
        '
        'txtCourse
        '
        Me.txtCourse.Location = New System.Drawing.Point(16, 54)
        Me.txtCourse.Name = "txtCourse"
        Me.txtCourse.Size = New System.Drawing.Size(300, 21)
        Me.txtCourse.TabIndex = 34
        '
        'lblFields
        '
        Me.lblFields.Location = New System.Drawing.Point(19, 90)
        Me.lblFields.Name = "lblFields"
        Me.lblFields.Size = New System.Drawing.Size(320, 32)
        Me.lblFields.TabIndex = 33
        Me.lblFields.Text = "Please select the field that contains the Response Device ID:"
        Me.lblFields.Visible = False
        '
        'classD
        '
        Me.classD.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.classD.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.classD.ForeColor = System.Drawing.Color.Black
        Me.classD.Location = New System.Drawing.Point(18, 38)
        Me.classD.Name = "classD"
        Me.classD.Size = New System.Drawing.Size(404, 32)
        Me.classD.TabIndex = 11
        Me.classD.Text = "Please enter the Course ID of the course you would like to import from:"
        '
        'mValue
        '
        Me.mValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mValue.Location = New System.Drawing.Point(178, 124)
        Me.mValue.Name = "mValue"
        Me.mValue.Size = New System.Drawing.Size(48, 21)
        Me.mValue.TabIndex = 13
        Me.mValue.Visible = False
        '
        'lblMax
        '
        Me.lblMax.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblMax.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMax.ForeColor = System.Drawing.Color.Black
        Me.lblMax.Location = New System.Drawing.Point(18, 125)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(160, 16)
        Me.lblMax.TabIndex = 16
        Me.lblMax.Text = "Maximum Value for Column:"
        Me.lblMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblMax.Visible = False
        '
        'colName
        '
        Me.colName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.colName.Location = New System.Drawing.Point(106, 100)
        Me.colName.Name = "colName"
        Me.colName.Size = New System.Drawing.Size(120, 21)
        Me.colName.TabIndex = 14
        Me.colName.Visible = False
        '
        'lblCol
        '
        Me.lblCol.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblCol.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCol.ForeColor = System.Drawing.Color.Black
        Me.lblCol.Location = New System.Drawing.Point(18, 103)
        Me.lblCol.Name = "lblCol"
        Me.lblCol.Size = New System.Drawing.Size(128, 16)
        Me.lblCol.TabIndex = 15
        Me.lblCol.Text = "Column Name:"
        Me.lblCol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCol.Visible = False
        '
        'BlkBrdWiz
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(571, 244)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.pnlPage2)
        Me.Controls.Add(Me.pnlPage3)
        Me.Controls.Add(Me.pnlPage1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BlkBrdWiz"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Blackboard Wizard"
        Me.pnlPage1.ResumeLayout(False)
        Me.gbxTask.ResumeLayout(False)
        Me.pnlPage2.ResumeLayout(False)
        Me.pnlPage2.PerformLayout()
        Me.pnlPage3.ResumeLayout(False)
        Me.pnlPage3.PerformLayout()
        Me.ResumeLayout(False)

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
    Friend WithEvents pass As System.Windows.Forms.TextBox
    Friend WithEvents uname As System.Windows.Forms.TextBox
    Friend WithEvents server As System.Windows.Forms.TextBox
    Friend WithEvents lblLogIn As System.Windows.Forms.Label
    Friend WithEvents lblPass As System.Windows.Forms.Label
    Friend WithEvents lblUName As System.Windows.Forms.Label
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents pnlPage3 As System.Windows.Forms.Panel
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents colName As System.Windows.Forms.TextBox
    Friend WithEvents mValue As System.Windows.Forms.TextBox
    Friend WithEvents ls10 As System.Windows.Forms.Label
    Friend WithEvents classD As System.Windows.Forms.Label
    Friend WithEvents lblClass As System.Windows.Forms.Label
    Friend WithEvents lblCol As System.Windows.Forms.Label
    Friend WithEvents cbxFields As System.Windows.Forms.ComboBox
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents lblBad As System.Windows.Forms.Label
    Friend WithEvents txtCourse As System.Windows.Forms.ComboBox
End Class
