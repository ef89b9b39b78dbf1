Partial Class ImportWebCT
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LogIn As System.Windows.Forms.Button
    Friend WithEvents classList As System.Windows.Forms.ListBox
    Friend WithEvents Server As System.Windows.Forms.TextBox
    Friend WithEvents PNumber As System.Windows.Forms.TextBox
    Friend WithEvents TextPass As System.Windows.Forms.TextBox
    Friend WithEvents TextUName As System.Windows.Forms.TextBox
    Friend WithEvents PortN As System.Windows.Forms.Label
    Friend WithEvents URL As System.Windows.Forms.Label
    Friend WithEvents SelectClass As System.Windows.Forms.Label
    Friend WithEvents Import As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Password As System.Windows.Forms.Label
    Friend WithEvents UsName As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LogIn = New System.Windows.Forms.Button
        Me.classList = New System.Windows.Forms.ListBox
        Me.Server = New System.Windows.Forms.TextBox
        Me.PNumber = New System.Windows.Forms.TextBox
        Me.TextPass = New System.Windows.Forms.TextBox
        Me.TextUName = New System.Windows.Forms.TextBox
        Me.PortN = New System.Windows.Forms.Label
        Me.URL = New System.Windows.Forms.Label
        Me.SelectClass = New System.Windows.Forms.Label
        Me.Import = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.Password = New System.Windows.Forms.Label
        Me.UsName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LogIn
        '
        Me.LogIn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LogIn.Location = New System.Drawing.Point(56, 136)
        Me.LogIn.Name = "LogIn"
        Me.LogIn.Size = New System.Drawing.Size(72, 24)
        Me.LogIn.TabIndex = 5
        Me.LogIn.Text = "Log In"
        '
        'classList
        '
        Me.classList.Location = New System.Drawing.Point(224, 32)
        Me.classList.Name = "classList"
        Me.classList.Size = New System.Drawing.Size(208, 95)
        Me.classList.TabIndex = 14
        '
        'Server
        '
        Me.Server.Location = New System.Drawing.Point(72, 8)
        Me.Server.Name = "Server"
        Me.Server.Size = New System.Drawing.Size(136, 20)
        Me.Server.TabIndex = 1
        Me.Server.Text = ""
        '
        'PNumber
        '
        Me.PNumber.Location = New System.Drawing.Point(72, 40)
        Me.PNumber.Name = "PNumber"
        Me.PNumber.Size = New System.Drawing.Size(136, 20)
        Me.PNumber.TabIndex = 2
        Me.PNumber.Text = ""
        '
        'TextPass
        '
        Me.TextPass.Location = New System.Drawing.Point(72, 104)
        Me.TextPass.Name = "TextPass"
        Me.TextPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextPass.Size = New System.Drawing.Size(136, 20)
        Me.TextPass.TabIndex = 4
        Me.TextPass.Text = ""
        '
        'TextUName
        '
        Me.TextUName.Location = New System.Drawing.Point(72, 72)
        Me.TextUName.Name = "TextUName"
        Me.TextUName.Size = New System.Drawing.Size(136, 20)
        Me.TextUName.TabIndex = 3
        Me.TextUName.Text = ""
        '
        'PortN
        '
        Me.PortN.Location = New System.Drawing.Point(8, 40)
        Me.PortN.Name = "PortN"
        Me.PortN.Size = New System.Drawing.Size(72, 16)
        Me.PortN.TabIndex = 10
        Me.PortN.Text = "Port #:"
        Me.PortN.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'URL
        '
        Me.URL.Location = New System.Drawing.Point(8, 8)
        Me.URL.Name = "URL"
        Me.URL.Size = New System.Drawing.Size(72, 16)
        Me.URL.TabIndex = 9
        Me.URL.Text = "Server:"
        Me.URL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SelectClass
        '
        Me.SelectClass.Location = New System.Drawing.Point(216, 8)
        Me.SelectClass.Name = "SelectClass"
        Me.SelectClass.Size = New System.Drawing.Size(216, 16)
        Me.SelectClass.TabIndex = 13
        Me.SelectClass.Text = "Please Select a Class from the List:"
        Me.SelectClass.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Import
        '
        Me.Import.Enabled = False
        Me.Import.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Import.Location = New System.Drawing.Point(248, 136)
        Me.Import.Name = "Import"
        Me.Import.Size = New System.Drawing.Size(72, 24)
        Me.Import.TabIndex = 6
        Me.Import.Text = "Import"
        '
        'btnClose
        '
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(328, 136)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(72, 24)
        Me.btnClose.TabIndex = 15
        Me.btnClose.Text = "Close"
        '
        'Password
        '
        Me.Password.Location = New System.Drawing.Point(8, 106)
        Me.Password.Name = "Password"
        Me.Password.Size = New System.Drawing.Size(72, 16)
        Me.Password.TabIndex = 17
        Me.Password.Text = "Password:"
        Me.Password.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UsName
        '
        Me.UsName.Location = New System.Drawing.Point(8, 74)
        Me.UsName.Name = "UsName"
        Me.UsName.Size = New System.Drawing.Size(72, 16)
        Me.UsName.TabIndex = 18
        Me.UsName.Text = "User Name:"
        Me.UsName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImportWebCT
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(437, 166)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.LogIn)
        Me.Controls.Add(Me.classList)
        Me.Controls.Add(Me.Server)
        Me.Controls.Add(Me.PNumber)
        Me.Controls.Add(Me.TextPass)
        Me.Controls.Add(Me.TextUName)
        Me.Controls.Add(Me.PortN)
        Me.Controls.Add(Me.URL)
        Me.Controls.Add(Me.SelectClass)
        Me.Controls.Add(Me.Import)
        Me.Controls.Add(Me.Password)
        Me.Controls.Add(Me.UsName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportWebCT"
        Me.Text = "WebCT Interface"
        Me.ResumeLayout(False)

    End Sub

End Class
