Partial Class frmProxySettings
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
    Friend WithEvents grpAuth As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtdomain As System.Windows.Forms.TextBox
    Friend WithEvents txtpass As System.Windows.Forms.TextBox
    Friend WithEvents txtuser As System.Windows.Forms.TextBox
    Friend WithEvents radManual As System.Windows.Forms.RadioButton
    Friend WithEvents radAuto As System.Windows.Forms.RadioButton
    Friend WithEvents grpSettings As System.Windows.Forms.GroupBox
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents chkAuth As System.Windows.Forms.CheckBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents btnTest As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnDone = New System.Windows.Forms.Button
        Me.btnTest = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.grpAuth = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtdomain = New System.Windows.Forms.TextBox
        Me.txtpass = New System.Windows.Forms.TextBox
        Me.txtuser = New System.Windows.Forms.TextBox
        Me.radManual = New System.Windows.Forms.RadioButton
        Me.radAuto = New System.Windows.Forms.RadioButton
        Me.grpSettings = New System.Windows.Forms.GroupBox
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.chkAuth = New System.Windows.Forms.CheckBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.lblAddress = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.grpAuth.SuspendLayout()
        Me.grpSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDone
        '
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDone.Location = New System.Drawing.Point(247, 236)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(74, 24)
        Me.btnDone.TabIndex = 1
        Me.btnDone.Text = "Done"
        '
        'btnTest
        '
        Me.btnTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTest.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTest.Location = New System.Drawing.Point(167, 236)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(74, 24)
        Me.btnTest.TabIndex = 9
        Me.btnTest.Text = "Test"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.grpAuth)
        Me.Panel1.Controls.Add(Me.radManual)
        Me.Panel1.Controls.Add(Me.radAuto)
        Me.Panel1.Controls.Add(Me.grpSettings)
        Me.Panel1.Location = New System.Drawing.Point(-1, -3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(336, 233)
        Me.Panel1.TabIndex = 10
        '
        'grpAuth
        '
        Me.grpAuth.Controls.Add(Me.Label3)
        Me.grpAuth.Controls.Add(Me.Label2)
        Me.grpAuth.Controls.Add(Me.Label1)
        Me.grpAuth.Controls.Add(Me.txtdomain)
        Me.grpAuth.Controls.Add(Me.txtpass)
        Me.grpAuth.Controls.Add(Me.txtuser)
        Me.grpAuth.Enabled = False
        Me.grpAuth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAuth.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpAuth.Location = New System.Drawing.Point(3, 113)
        Me.grpAuth.Name = "grpAuth"
        Me.grpAuth.Size = New System.Drawing.Size(328, 90)
        Me.grpAuth.TabIndex = 0
        Me.grpAuth.TabStop = False
        Me.grpAuth.Text = "Authentication"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(142, 16)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Domain"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(142, 16)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Password"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(142, 16)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Username"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtdomain
        '
        Me.txtdomain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtdomain.Location = New System.Drawing.Point(169, 64)
        Me.txtdomain.Name = "txtdomain"
        Me.txtdomain.Size = New System.Drawing.Size(149, 21)
        Me.txtdomain.TabIndex = 9
        '
        'txtpass
        '
        Me.txtpass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtpass.Location = New System.Drawing.Point(169, 40)
        Me.txtpass.Name = "txtpass"
        Me.txtpass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtpass.Size = New System.Drawing.Size(149, 21)
        Me.txtpass.TabIndex = 8
        '
        'txtuser
        '
        Me.txtuser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtuser.Location = New System.Drawing.Point(169, 16)
        Me.txtuser.Name = "txtuser"
        Me.txtuser.Size = New System.Drawing.Size(149, 21)
        Me.txtuser.TabIndex = 7
        '
        'radManual
        '
        Me.radManual.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radManual.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radManual.ForeColor = System.Drawing.SystemColors.Highlight
        Me.radManual.Location = New System.Drawing.Point(11, 27)
        Me.radManual.Name = "radManual"
        Me.radManual.Size = New System.Drawing.Size(324, 24)
        Me.radManual.TabIndex = 3
        Me.radManual.Text = "Manually configure proxy settings"
        '
        'radAuto
        '
        Me.radAuto.Checked = True
        Me.radAuto.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radAuto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radAuto.ForeColor = System.Drawing.SystemColors.Highlight
        Me.radAuto.Location = New System.Drawing.Point(11, 5)
        Me.radAuto.Name = "radAuto"
        Me.radAuto.Size = New System.Drawing.Size(324, 24)
        Me.radAuto.TabIndex = 2
        Me.radAuto.TabStop = True
        Me.radAuto.Text = "Automatically detect proxy settings"
        '
        'grpSettings
        '
        Me.grpSettings.Controls.Add(Me.txtAddress)
        Me.grpSettings.Controls.Add(Me.chkAuth)
        Me.grpSettings.Controls.Add(Me.lblPort)
        Me.grpSettings.Controls.Add(Me.txtPort)
        Me.grpSettings.Controls.Add(Me.lblAddress)
        Me.grpSettings.Enabled = False
        Me.grpSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSettings.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSettings.Location = New System.Drawing.Point(3, 51)
        Me.grpSettings.Name = "grpSettings"
        Me.grpSettings.Size = New System.Drawing.Size(328, 59)
        Me.grpSettings.TabIndex = 0
        Me.grpSettings.TabStop = False
        Me.grpSettings.Text = "Proxy Server Settings"
        '
        'txtAddress
        '
        Me.txtAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAddress.Location = New System.Drawing.Point(80, 16)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(96, 21)
        Me.txtAddress.TabIndex = 4
        '
        'chkAuth
        '
        Me.chkAuth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuth.Location = New System.Drawing.Point(8, 40)
        Me.chkAuth.Name = "chkAuth"
        Me.chkAuth.Size = New System.Drawing.Size(314, 16)
        Me.chkAuth.TabIndex = 6
        Me.chkAuth.Text = "My proxy requires authentication"
        '
        'lblPort
        '
        Me.lblPort.Location = New System.Drawing.Point(180, 16)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(78, 16)
        Me.lblPort.TabIndex = 3
        Me.lblPort.Text = "Port:"
        Me.lblPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPort
        '
        Me.txtPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPort.Location = New System.Drawing.Point(270, 16)
        Me.txtPort.MaxLength = 6
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(48, 21)
        Me.txtPort.TabIndex = 5
        Me.txtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblAddress
        '
        Me.lblAddress.Location = New System.Drawing.Point(9, 16)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(67, 16)
        Me.lblAddress.TabIndex = 2
        Me.lblAddress.Text = "Address:"
        Me.lblAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmProxySettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(333, 266)
        Me.Controls.Add(Me.btnTest)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmProxySettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Proxy Server Settings"
        Me.Panel1.ResumeLayout(False)
        Me.grpAuth.ResumeLayout(False)
        Me.grpAuth.PerformLayout()
        Me.grpSettings.ResumeLayout(False)
        Me.grpSettings.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
