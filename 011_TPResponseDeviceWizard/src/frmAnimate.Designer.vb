<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnimate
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
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.tmrShrink = New System.Windows.Forms.Timer(Me.components)
        Me.lst = New System.Windows.Forms.DataGridView
        Me.DevNum = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DevID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Locations = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Response = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.lst, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tmrShrink
        '
        Me.tmrShrink.Interval = 20
        '
        'lst
        '
        Me.lst.AllowUserToAddRows = False
        Me.lst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lst.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.lst.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lst.ColumnHeadersVisible = False
        Me.lst.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DevNum, Me.DevID, Me.Locations, Me.Response})
        Me.lst.Location = New System.Drawing.Point(0, 0)
        Me.lst.Name = "lst"
        Me.lst.RowHeadersVisible = False
        Me.lst.RowTemplate.Height = 44
        Me.lst.Size = New System.Drawing.Size(845, 44)
        Me.lst.TabIndex = 0
        '
        'DevNum
        '
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.White
        Me.DevNum.DefaultCellStyle = DataGridViewCellStyle1
        Me.DevNum.HeaderText = "Device #"
        Me.DevNum.Name = "DevNum"
        Me.DevNum.ReadOnly = True
        '
        'DevID
        '
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.White
        Me.DevID.DefaultCellStyle = DataGridViewCellStyle2
        Me.DevID.HeaderText = "Device ID"
        Me.DevID.Name = "DevID"
        Me.DevID.ReadOnly = True
        '
        'Locations
        '
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.White
        Me.Locations.DefaultCellStyle = DataGridViewCellStyle3
        Me.Locations.HeaderText = "Location"
        Me.Locations.Name = "Locations"
        Me.Locations.ReadOnly = True
        '
        'Response
        '
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.White
        Me.Response.DefaultCellStyle = DataGridViewCellStyle4
        Me.Response.HeaderText = "Response"
        Me.Response.Name = "Response"
        Me.Response.ReadOnly = True
        '
        'frmAnimate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(845, 44)
        Me.Controls.Add(Me.lst)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAnimate"
        Me.ShowInTaskbar = False
        Me.Text = "frmAnimate"
        CType(Me.lst, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrShrink As System.Windows.Forms.Timer
    Friend WithEvents lst As System.Windows.Forms.DataGridView
    Friend WithEvents DevNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DevID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Locations As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Response As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
