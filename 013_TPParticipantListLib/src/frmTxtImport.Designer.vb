<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmTxtImport
	Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.radTab = New System.Windows.Forms.RadioButton()
        Me.radComma = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblCol = New System.Windows.Forms.Label()
        Me.cbxCol = New System.Windows.Forms.ComboBox()
        Me.lblRow = New System.Windows.Forms.Label()
        Me.cbxRow = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboTQ = New System.Windows.Forms.ComboBox()
        Me.txtOther = New System.Windows.Forms.TextBox()
        Me.radOther = New System.Windows.Forms.RadioButton()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.PVGridView = New System.Windows.Forms.DataGridView()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PVGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'radTab
        '
        Me.radTab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radTab.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radTab.Location = New System.Drawing.Point(16, 16)
        Me.radTab.Name = "radTab"
        Me.radTab.Size = New System.Drawing.Size(178, 24)
        Me.radTab.TabIndex = 1
        Me.radTab.Tag = "0"
        Me.radTab.Text = "Tab Delimited"
        '
        'radComma
        '
        Me.radComma.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radComma.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radComma.Location = New System.Drawing.Point(16, 40)
        Me.radComma.Name = "radComma"
        Me.radComma.Size = New System.Drawing.Size(178, 24)
        Me.radComma.TabIndex = 2
        Me.radComma.Tag = "1"
        Me.radComma.Text = "Comma Delimited"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblCol)
        Me.GroupBox1.Controls.Add(Me.cbxCol)
        Me.GroupBox1.Controls.Add(Me.lblRow)
        Me.GroupBox1.Controls.Add(Me.cbxRow)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.cboTQ)
        Me.GroupBox1.Controls.Add(Me.txtOther)
        Me.GroupBox1.Controls.Add(Me.radOther)
        Me.GroupBox1.Controls.Add(Me.radTab)
        Me.GroupBox1.Controls.Add(Me.radComma)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(416, 100)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'lblCol
        '
        Me.lblCol.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCol.Location = New System.Drawing.Point(193, 68)
        Me.lblCol.Name = "lblCol"
        Me.lblCol.Size = New System.Drawing.Size(141, 16)
        Me.lblCol.TabIndex = 18
        Me.lblCol.Text = "Starting Column"
        Me.lblCol.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxCol
        '
        Me.cbxCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCol.Location = New System.Drawing.Point(342, 66)
        Me.cbxCol.Name = "cbxCol"
        Me.cbxCol.Size = New System.Drawing.Size(56, 21)
        Me.cbxCol.TabIndex = 17
        '
        'lblRow
        '
        Me.lblRow.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRow.Location = New System.Drawing.Point(209, 43)
        Me.lblRow.Name = "lblRow"
        Me.lblRow.Size = New System.Drawing.Size(125, 18)
        Me.lblRow.TabIndex = 16
        Me.lblRow.Text = "Starting Row"
        Me.lblRow.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxRow
        '
        Me.cbxRow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxRow.Location = New System.Drawing.Point(342, 42)
        Me.cbxRow.Name = "cbxRow"
        Me.cbxRow.Size = New System.Drawing.Size(56, 21)
        Me.cbxRow.TabIndex = 15
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(209, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 16)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Text qualifier"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboTQ
        '
        Me.cboTQ.Items.AddRange(New Object() {"""", "'", "(none)"})
        Me.cboTQ.Location = New System.Drawing.Point(342, 18)
        Me.cboTQ.Name = "cboTQ"
        Me.cboTQ.Size = New System.Drawing.Size(56, 21)
        Me.cboTQ.TabIndex = 13
        Me.cboTQ.Text = "(none)"
        '
        'txtOther
        '
        Me.txtOther.Enabled = False
        Me.txtOther.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOther.Location = New System.Drawing.Point(106, 64)
        Me.txtOther.MaxLength = 1
        Me.txtOther.Name = "txtOther"
        Me.txtOther.Size = New System.Drawing.Size(21, 20)
        Me.txtOther.TabIndex = 12
        '
        'radOther
        '
        Me.radOther.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radOther.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radOther.Location = New System.Drawing.Point(16, 64)
        Me.radOther.Name = "radOther"
        Me.radOther.Size = New System.Drawing.Size(84, 24)
        Me.radOther.TabIndex = 11
        Me.radOther.Tag = "2"
        Me.radOther.Text = "Other"
        '
        'btnImport
        '
        Me.btnImport.BackColor = System.Drawing.Color.White
        Me.btnImport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnImport.ForeColor = System.Drawing.SystemColors.Highlight
        Me.btnImport.Location = New System.Drawing.Point(373, 260)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(56, 24)
        Me.btnImport.TabIndex = 30
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.White
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.Highlight
        Me.btnCancel.Location = New System.Drawing.Point(313, 260)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(56, 24)
        Me.btnCancel.TabIndex = 31
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'PVGridView
        '
        Me.PVGridView.AllowUserToAddRows = False
        Me.PVGridView.AllowUserToDeleteRows = False
        Me.PVGridView.AllowUserToResizeColumns = False
        Me.PVGridView.AllowUserToResizeRows = False
        Me.PVGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PVGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.PVGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PVGridView.ColumnHeadersVisible = False
        Me.PVGridView.Location = New System.Drawing.Point(13, 104)
        Me.PVGridView.Name = "PVGridView"
        Me.PVGridView.ReadOnly = True
        Me.PVGridView.RowHeadersVisible = False
        Me.PVGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.PVGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.PVGridView.ShowCellErrors = False
        Me.PVGridView.ShowCellToolTips = False
        Me.PVGridView.ShowEditingIcon = False
        Me.PVGridView.ShowRowErrors = False
        Me.PVGridView.Size = New System.Drawing.Size(416, 152)
        Me.PVGridView.TabIndex = 32
        '
        'frmTxtImport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(442, 288)
        Me.Controls.Add(Me.PVGridView)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTxtImport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Text File Import"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PVGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PVGridView As System.Windows.Forms.DataGridView
    Friend WithEvents radTab As System.Windows.Forms.RadioButton
    Friend WithEvents radComma As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbxRow As System.Windows.Forms.ComboBox
    Friend WithEvents lblRow As System.Windows.Forms.Label
    Friend WithEvents txtOther As System.Windows.Forms.TextBox
    Friend WithEvents radOther As System.Windows.Forms.RadioButton
    Friend WithEvents lblCol As System.Windows.Forms.Label
    Friend WithEvents cbxCol As System.Windows.Forms.ComboBox
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cboTQ As System.Windows.Forms.ComboBox

End Class
