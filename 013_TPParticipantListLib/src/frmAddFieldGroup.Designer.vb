<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddFieldGroup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddFieldGroup))
        Me.pnlAdd = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.txtAdd = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.GroupFieldView = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.lblFieldGrp = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnFinish = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlAdd.SuspendLayout
        Me.Panel1.SuspendLayout
        Me.SuspendLayout
        '
        'pnlAdd
        '
        Me.pnlAdd.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlAdd.BackColor = System.Drawing.Color.White
        Me.pnlAdd.Controls.Add(Me.Label13)
        Me.pnlAdd.Controls.Add(Me.btnAdd)
        Me.pnlAdd.Controls.Add(Me.txtAdd)
        Me.pnlAdd.Controls.Add(Me.Label9)
        Me.pnlAdd.Controls.Add(Me.btnRemove)
        Me.pnlAdd.Controls.Add(Me.GroupFieldView)
        Me.pnlAdd.Controls.Add(Me.lblFieldGrp)
        Me.pnlAdd.Controls.Add(Me.Label12)
        Me.pnlAdd.Location = New System.Drawing.Point(3, 3)
        Me.pnlAdd.Name = "pnlAdd"
        Me.pnlAdd.Size = New System.Drawing.Size(467, 209)
        Me.pnlAdd.TabIndex = 22
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239,Byte),Integer), CType(CType(150,Byte),Integer), CType(CType(21,Byte),Integer))
        Me.Label13.Location = New System.Drawing.Point(47, 124)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(208, 32)
        Me.Label13.TabIndex = 34
        Me.Label13.Text = "Check the groups..."
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnAdd
        '
        Me.btnAdd.BackColor = System.Drawing.Color.White
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdd.ForeColor = System.Drawing.SystemColors.Highlight
        Me.btnAdd.Location = New System.Drawing.Point(169, 72)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(61, 24)
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "+"
        Me.btnAdd.UseVisualStyleBackColor = false
        '
        'txtAdd
        '
        Me.txtAdd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAdd.Location = New System.Drawing.Point(31, 72)
        Me.txtAdd.Name = "txtAdd"
        Me.txtAdd.ShortcutsEnabled = false
        Me.txtAdd.Size = New System.Drawing.Size(136, 21)
        Me.txtAdd.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15,Byte),Integer), CType(CType(107,Byte),Integer), CType(CType(191,Byte),Integer))
        Me.Label9.Location = New System.Drawing.Point(31, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(112, 16)
        Me.Label9.TabIndex = 31
        Me.Label9.Text = "Create new grp"
        '
        'btnRemove
        '
        Me.btnRemove.BackColor = System.Drawing.Color.White
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemove.ForeColor = System.Drawing.SystemColors.Highlight
        Me.btnRemove.Location = New System.Drawing.Point(387, 165)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(61, 24)
        Me.btnRemove.TabIndex = 3
        Me.btnRemove.Text = "-"
        Me.btnRemove.UseVisualStyleBackColor = false
        '
        'GroupFieldView
        '
        Me.GroupFieldView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GroupFieldView.CheckBoxes = true
        Me.GroupFieldView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.GroupFieldView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.GroupFieldView.Location = New System.Drawing.Point(288, 72)
        Me.GroupFieldView.Name = "GroupFieldView"
        Me.GroupFieldView.Size = New System.Drawing.Size(160, 87)
        Me.GroupFieldView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.GroupFieldView.TabIndex = 2
        Me.GroupFieldView.UseCompatibleStateImageBehavior = false
        Me.GroupFieldView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Group"
        Me.ColumnHeader2.Width = 138
        '
        'lblFieldGrp
        '
        Me.lblFieldGrp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblFieldGrp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15,Byte),Integer), CType(CType(107,Byte),Integer), CType(CType(191,Byte),Integer))
        Me.lblFieldGrp.Location = New System.Drawing.Point(288, 56)
        Me.lblFieldGrp.Name = "lblFieldGrp"
        Me.lblFieldGrp.Size = New System.Drawing.Size(100, 16)
        Me.lblFieldGrp.TabIndex = 18
        Me.lblFieldGrp.Text = "Incl Grps"
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15,Byte),Integer), CType(CType(107,Byte),Integer), CType(CType(191,Byte),Integer))
        Me.Label12.Location = New System.Drawing.Point(8, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(450, 23)
        Me.Label12.TabIndex = 26
        Me.Label12.Text = "Add Groups 2 PList"
        '
        'btnFinish
        '
        Me.btnFinish.BackColor = System.Drawing.Color.White
        Me.btnFinish.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFinish.ForeColor = System.Drawing.SystemColors.Highlight
        Me.btnFinish.Location = New System.Drawing.Point(408, 9)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(64, 24)
        Me.btnFinish.TabIndex = 5
        Me.btnFinish.Text = "F"
        Me.btnFinish.UseVisualStyleBackColor = false
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.White
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.Highlight
        Me.btnCancel.Location = New System.Drawing.Point(338, 9)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "C"
        Me.btnCancel.UseVisualStyleBackColor = false
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnFinish)
        Me.Panel1.Location = New System.Drawing.Point(0, 216)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(475, 42)
        Me.Panel1.TabIndex = 37
        '
        'frmAddFieldGroup
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(51,Byte),Integer), CType(CType(153,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.ClientSize = New System.Drawing.Size(473, 255)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlAdd)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frmAddFieldGroup"
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmAddGroup"
        Me.pnlAdd.ResumeLayout(false)
        Me.pnlAdd.PerformLayout
        Me.Panel1.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents pnlAdd As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents txtAdd As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents GroupFieldView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblFieldGrp As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
