Partial Class TPPartInfoDialog

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblTips As System.Windows.Forms.Label

    '/**
    'Required by the Windows Form Designer
    '// </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ctxtCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxtCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxtPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxtClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxtAddRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReturn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFreeze As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGetBBoard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGetWebCT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGetDelText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrOpen As System.Windows.Forms.Timer
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ColumnCtxtMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ClearAllContentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveFieldGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxtRenameField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents IncludeInTeamCompetitionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ctxtAddFieldOrGrp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutctxtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyctxtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PastectxtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxtFreezeCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxtSetToAuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAddFieldOrGrp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRenameField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemoveField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAddField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddGrp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxtAddField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxtAddGrp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PLGridView As System.Windows.Forms.DataGridView

#End Region

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TPPartInfoDialog))
        Me.lblWait = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PLGridView = New System.Windows.Forms.DataGridView
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctxtCut = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxtCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxtPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxtClear = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ctxtAddRow = New System.Windows.Forms.ToolStripMenuItem
        Me.btnDone = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblTips = New System.Windows.Forms.Label
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.MnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuReturn = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCut = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSelectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuClear = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAddRow = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAddFieldOrGrp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAddField = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAddGrp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemoveField = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRenameField = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFreeze = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGetBBoard = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGetWebCT = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGetDelText = New System.Windows.Forms.ToolStripMenuItem
        Me.tmrOpen = New System.Windows.Forms.Timer(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button
        Me.ColumnCtxtMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CutctxtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyctxtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PastectxtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ClearAllContentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ctxtAddFieldOrGrp = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxtAddField = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxtAddGrp = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxtRenameField = New System.Windows.Forms.ToolStripMenuItem
        Me.RemoveFieldGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ctxtFreezeCol = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxtSetToAuto = New System.Windows.Forms.ToolStripMenuItem
        Me.IncludeInTeamCompetitionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel1.SuspendLayout()
        CType(Me.PLGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ColumnCtxtMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblWait
        '
        Me.lblWait.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWait.BackColor = System.Drawing.Color.White
        Me.lblWait.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWait.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblWait.Location = New System.Drawing.Point(0, 0)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(591, 289)
        Me.lblWait.TabIndex = 32
        Me.lblWait.Text = "Please wait while loading..."
        Me.lblWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.PLGridView)
        Me.Panel1.Controls.Add(Me.lblWait)
        Me.Panel1.Location = New System.Drawing.Point(3, 27)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(592, 280)
        Me.Panel1.TabIndex = 33
        '
        'PLGridView
        '
        Me.PLGridView.AllowUserToAddRows = False
        Me.PLGridView.AllowUserToDeleteRows = False
        Me.PLGridView.AllowUserToResizeRows = False
        Me.PLGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PLGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.PLGridView.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PLGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.PLGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PLGridView.Location = New System.Drawing.Point(-1, -1)
        Me.PLGridView.Name = "PLGridView"
        Me.PLGridView.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
        Me.PLGridView.RowHeadersWidth = 43
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PLGridView.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.PLGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.PLGridView.ShowCellErrors = False
        Me.PLGridView.ShowCellToolTips = False
        Me.PLGridView.ShowEditingIcon = False
        Me.PLGridView.ShowRowErrors = False
        Me.PLGridView.Size = New System.Drawing.Size(592, 264)
        Me.PLGridView.TabIndex = 34
        Me.PLGridView.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxtCut, Me.ctxtCopy, Me.ctxtPaste, Me.ctxtClear, Me.ToolStripSeparator1, Me.ctxtAddRow})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.ShowCheckMargin = True
        Me.ContextMenuStrip1.ShowImageMargin = False
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(128, 120)
        '
        'ctxtCut
        '
        Me.ctxtCut.Name = "ctxtCut"
        Me.ctxtCut.Size = New System.Drawing.Size(127, 22)
        Me.ctxtCut.Text = "Kut"
        '
        'ctxtCopy
        '
        Me.ctxtCopy.Name = "ctxtCopy"
        Me.ctxtCopy.Size = New System.Drawing.Size(127, 22)
        Me.ctxtCopy.Text = "Cpy"
        '
        'ctxtPaste
        '
        Me.ctxtPaste.Name = "ctxtPaste"
        Me.ctxtPaste.Size = New System.Drawing.Size(127, 22)
        Me.ctxtPaste.Text = "Pste"
        '
        'ctxtClear
        '
        Me.ctxtClear.Name = "ctxtClear"
        Me.ctxtClear.Size = New System.Drawing.Size(127, 22)
        Me.ctxtClear.Text = "Clr"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(124, 6)
        '
        'ctxtAddRow
        '
        Me.ctxtAddRow.Name = "ctxtAddRow"
        Me.ctxtAddRow.Size = New System.Drawing.Size(127, 22)
        Me.ctxtAddRow.Text = "Add Part"
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.BackColor = System.Drawing.Color.White
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDone.ForeColor = System.Drawing.SystemColors.Highlight
        Me.btnDone.Location = New System.Drawing.Point(521, 360)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(74, 24)
        Me.btnDone.TabIndex = 34
        Me.btnDone.Text = "Done"
        Me.btnDone.UseVisualStyleBackColor = False
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.lblTips)
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Controls.Add(Me.MenuStrip1)
        Me.Panel2.Location = New System.Drawing.Point(-1, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(601, 347)
        Me.Panel2.TabIndex = 35
        '
        'lblTips
        '
        Me.lblTips.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTips.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblTips.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTips.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblTips.Location = New System.Drawing.Point(3, 291)
        Me.lblTips.Name = "lblTips"
        Me.lblTips.Size = New System.Drawing.Size(592, 54)
        Me.lblTips.TabIndex = 36
        Me.lblTips.Text = "Please Select a Participant List you would like to edit by clicking the File menu" & _
            " and click Open."
        '
        'MenuStrip1
        '
        Me.MenuStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFile, Me.MnuEdit, Me.MnuImport})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(599, 24)
        Me.MenuStrip1.TabIndex = 37
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MnuFile
        '
        Me.MnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpen, Me.mnuSave, Me.mnuSaveAs, Me.ToolStripSeparator2, Me.mnuReturn})
        Me.MnuFile.Name = "MnuFile"
        Me.MnuFile.Size = New System.Drawing.Size(35, 20)
        Me.MnuFile.Text = "File"
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOpen.Size = New System.Drawing.Size(135, 22)
        Me.mnuOpen.Text = "O"
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSave.Size = New System.Drawing.Size(135, 22)
        Me.mnuSave.Text = "Sv"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.Size = New System.Drawing.Size(135, 22)
        Me.mnuSaveAs.Text = "Sv As"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(132, 6)
        '
        'mnuReturn
        '
        Me.mnuReturn.Name = "mnuReturn"
        Me.mnuReturn.ShortcutKeys = System.Windows.Forms.Keys.F10
        Me.mnuReturn.Size = New System.Drawing.Size(135, 22)
        Me.mnuReturn.Text = "Ret"
        '
        'MnuEdit
        '
        Me.MnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCut, Me.mnuCopy, Me.mnuPaste, Me.mnuSelectAll, Me.mnuClear, Me.ToolStripSeparator3, Me.mnuAddRow, Me.ToolStripSeparator7, Me.mnuAddFieldOrGrp, Me.mnuRemoveField, Me.mnuRenameField, Me.ToolStripSeparator8, Me.mnuFreeze})
        Me.MnuEdit.Name = "MnuEdit"
        Me.MnuEdit.Size = New System.Drawing.Size(37, 20)
        Me.MnuEdit.Text = "Edit"
        '
        'mnuCut
        '
        Me.mnuCut.Enabled = False
        Me.mnuCut.Name = "mnuCut"
        Me.mnuCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mnuCut.Size = New System.Drawing.Size(152, 22)
        Me.mnuCut.Text = "Kut"
        '
        'mnuCopy
        '
        Me.mnuCopy.Enabled = False
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuCopy.Size = New System.Drawing.Size(152, 22)
        Me.mnuCopy.Text = "Cpy"
        '
        'mnuPaste
        '
        Me.mnuPaste.Enabled = False
        Me.mnuPaste.Name = "mnuPaste"
        Me.mnuPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuPaste.Size = New System.Drawing.Size(152, 22)
        Me.mnuPaste.Text = "Pste"
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.Name = "mnuSelectAll"
        Me.mnuSelectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnuSelectAll.Size = New System.Drawing.Size(152, 22)
        Me.mnuSelectAll.Text = "Sel All"
        '
        'mnuClear
        '
        Me.mnuClear.Name = "mnuClear"
        Me.mnuClear.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.mnuClear.Size = New System.Drawing.Size(152, 22)
        Me.mnuClear.Text = "Clr"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(149, 6)
        '
        'mnuAddRow
        '
        Me.mnuAddRow.Name = "mnuAddRow"
        Me.mnuAddRow.Size = New System.Drawing.Size(152, 22)
        Me.mnuAddRow.Text = "Add Part"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(149, 6)
        '
        'mnuAddFieldOrGrp
        '
        Me.mnuAddFieldOrGrp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddField, Me.mnuAddGrp})
        Me.mnuAddFieldOrGrp.Name = "mnuAddFieldOrGrp"
        Me.mnuAddFieldOrGrp.Size = New System.Drawing.Size(152, 22)
        Me.mnuAddFieldOrGrp.Text = "+ F/G"
        '
        'mnuAddField
        '
        Me.mnuAddField.Name = "mnuAddField"
        Me.mnuAddField.Size = New System.Drawing.Size(105, 22)
        Me.mnuAddField.Text = "field"
        '
        'mnuAddGrp
        '
        Me.mnuAddGrp.Name = "mnuAddGrp"
        Me.mnuAddGrp.Size = New System.Drawing.Size(105, 22)
        Me.mnuAddGrp.Text = "grp"
        '
        'mnuRemoveField
        '
        Me.mnuRemoveField.Name = "mnuRemoveField"
        Me.mnuRemoveField.Size = New System.Drawing.Size(152, 22)
        Me.mnuRemoveField.Text = "- F/G"
        '
        'mnuRenameField
        '
        Me.mnuRenameField.Name = "mnuRenameField"
        Me.mnuRenameField.Size = New System.Drawing.Size(152, 22)
        Me.mnuRenameField.Text = "Rename F/G"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(149, 6)
        '
        'mnuFreeze
        '
        Me.mnuFreeze.Name = "mnuFreeze"
        Me.mnuFreeze.Size = New System.Drawing.Size(152, 22)
        Me.mnuFreeze.Text = "Mr Freeze"
        '
        'MnuImport
        '
        Me.MnuImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGetBBoard, Me.mnuGetWebCT, Me.mnuGetDelText})
        Me.MnuImport.Name = "MnuImport"
        Me.MnuImport.Size = New System.Drawing.Size(51, 20)
        Me.MnuImport.Text = "Import"
        '
        'mnuGetBBoard
        '
        Me.mnuGetBBoard.Enabled = False
        Me.mnuGetBBoard.Name = "mnuGetBBoard"
        Me.mnuGetBBoard.Size = New System.Drawing.Size(146, 22)
        Me.mnuGetBBoard.Text = "Blackboard 6"
        Me.mnuGetBBoard.Visible = False
        '
        'mnuGetWebCT
        '
        Me.mnuGetWebCT.Enabled = False
        Me.mnuGetWebCT.Name = "mnuGetWebCT"
        Me.mnuGetWebCT.Size = New System.Drawing.Size(146, 22)
        Me.mnuGetWebCT.Text = "WebCT 4"
        Me.mnuGetWebCT.Visible = False
        '
        'mnuGetDelText
        '
        Me.mnuGetDelText.Name = "mnuGetDelText"
        Me.mnuGetDelText.Size = New System.Drawing.Size(146, 22)
        Me.mnuGetDelText.Text = "Excel Del"
        '
        'tmrOpen
        '
        Me.tmrOpen.Interval = 1
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(441, 360)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 36
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'ColumnCtxtMenu
        '
        Me.ColumnCtxtMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CutctxtToolStripMenuItem, Me.CopyctxtToolStripMenuItem, Me.PastectxtToolStripMenuItem, Me.ClearAllContentToolStripMenuItem, Me.ToolStripSeparator6, Me.ctxtAddFieldOrGrp, Me.ctxtRenameField, Me.RemoveFieldGroupToolStripMenuItem, Me.ToolStripSeparator5, Me.ctxtFreezeCol, Me.ctxtSetToAuto, Me.IncludeInTeamCompetitionToolStripMenuItem})
        Me.ColumnCtxtMenu.Name = "ColumnCtxtMenu"
        Me.ColumnCtxtMenu.Size = New System.Drawing.Size(221, 236)
        '
        'CutctxtToolStripMenuItem
        '
        Me.CutctxtToolStripMenuItem.Name = "CutctxtToolStripMenuItem"
        Me.CutctxtToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.CutctxtToolStripMenuItem.Text = "Kut"
        '
        'CopyctxtToolStripMenuItem
        '
        Me.CopyctxtToolStripMenuItem.Name = "CopyctxtToolStripMenuItem"
        Me.CopyctxtToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.CopyctxtToolStripMenuItem.Text = "Cpy"
        '
        'PastectxtToolStripMenuItem
        '
        Me.PastectxtToolStripMenuItem.Name = "PastectxtToolStripMenuItem"
        Me.PastectxtToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.PastectxtToolStripMenuItem.Text = "Pste"
        '
        'ClearAllContentToolStripMenuItem
        '
        Me.ClearAllContentToolStripMenuItem.Name = "ClearAllContentToolStripMenuItem"
        Me.ClearAllContentToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.ClearAllContentToolStripMenuItem.Text = "Clr"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(217, 6)
        '
        'ctxtAddFieldOrGrp
        '
        Me.ctxtAddFieldOrGrp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxtAddField, Me.ctxtAddGrp})
        Me.ctxtAddFieldOrGrp.Name = "ctxtAddFieldOrGrp"
        Me.ctxtAddFieldOrGrp.Size = New System.Drawing.Size(220, 22)
        Me.ctxtAddFieldOrGrp.Text = "+ F/G"
        '
        'ctxtAddField
        '
        Me.ctxtAddField.Name = "ctxtAddField"
        Me.ctxtAddField.Size = New System.Drawing.Size(105, 22)
        Me.ctxtAddField.Text = "field"
        '
        'ctxtAddGrp
        '
        Me.ctxtAddGrp.Name = "ctxtAddGrp"
        Me.ctxtAddGrp.Size = New System.Drawing.Size(105, 22)
        Me.ctxtAddGrp.Text = "grp"
        '
        'ctxtRenameField
        '
        Me.ctxtRenameField.Name = "ctxtRenameField"
        Me.ctxtRenameField.Size = New System.Drawing.Size(220, 22)
        Me.ctxtRenameField.Text = "Rename F/G"
        '
        'RemoveFieldGroupToolStripMenuItem
        '
        Me.RemoveFieldGroupToolStripMenuItem.Name = "RemoveFieldGroupToolStripMenuItem"
        Me.RemoveFieldGroupToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.RemoveFieldGroupToolStripMenuItem.Text = "- F/G"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(217, 6)
        Me.ToolStripSeparator5.Visible = False
        '
        'ctxtFreezeCol
        '
        Me.ctxtFreezeCol.Name = "ctxtFreezeCol"
        Me.ctxtFreezeCol.Size = New System.Drawing.Size(220, 22)
        Me.ctxtFreezeCol.Text = "Mr. Freeze"
        '
        'ctxtSetToAuto
        '
        Me.ctxtSetToAuto.Name = "ctxtSetToAuto"
        Me.ctxtSetToAuto.Size = New System.Drawing.Size(220, 22)
        Me.ctxtSetToAuto.Text = "Auto"
        '
        'IncludeInTeamCompetitionToolStripMenuItem
        '
        Me.IncludeInTeamCompetitionToolStripMenuItem.Enabled = False
        Me.IncludeInTeamCompetitionToolStripMenuItem.Name = "IncludeInTeamCompetitionToolStripMenuItem"
        Me.IncludeInTeamCompetitionToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.IncludeInTeamCompetitionToolStripMenuItem.Text = "Include in Team Competition"
        Me.IncludeInTeamCompetitionToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(32, 19)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(32, 19)
        '
        'TPPartInfoDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(598, 396)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "TPPartInfoDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Participant Information"
        Me.Panel1.ResumeLayout(False)
        CType(Me.PLGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ColumnCtxtMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
