<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class frmValidUser
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.wbTest = New System.Windows.Forms.WebBrowser
        Me.tmrTrigger = New System.Windows.Forms.Timer(Me.components)
        Me.lblCover = New System.Windows.Forms.Label
        Me.tmrEnd = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'wbTest
        '
        Me.wbTest.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.wbTest.Location = New System.Drawing.Point(7, 12)
        Me.wbTest.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbTest.Name = "wbTest"
        Me.wbTest.Size = New System.Drawing.Size(298, 89)
        Me.wbTest.TabIndex = 1
        '
        'tmrTrigger
        '
        '
        'lblCover
        '
        Me.lblCover.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCover.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCover.Location = New System.Drawing.Point(0, 0)
        Me.lblCover.Name = "lblCover"
        Me.lblCover.Size = New System.Drawing.Size(317, 113)
        Me.lblCover.TabIndex = 2
        Me.lblCover.Text = "Validating Login..."
        Me.lblCover.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tmrEnd
        '
        Me.tmrEnd.Enabled = True
        Me.tmrEnd.Interval = 2000
        '
        'frmValidUser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(317, 113)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblCover)
        Me.Controls.Add(Me.wbTest)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmValidUser"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wbTest As System.Windows.Forms.WebBrowser
    Friend WithEvents tmrTrigger As System.Windows.Forms.Timer
    Friend WithEvents lblCover As System.Windows.Forms.Label
    Friend WithEvents tmrEnd As System.Windows.Forms.Timer
#End Region
End Class
