Partial Friend Class frmPList
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPList))
        Me.pnlStep2 = New System.Windows.Forms.Panel
        Me.btnModify = New System.Windows.Forms.Button
        Me.tbrAddRemove = New System.Windows.Forms.ToolBar
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tbrUpDown = New System.Windows.Forms.ToolBar
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.btnAddField = New System.Windows.Forms.Button
        Me.chkUseGroups = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lstFieldsAdded = New System.Windows.Forms.ListBox
        Me.lstFields = New System.Windows.Forms.ListBox
        Me.txtMyField = New System.Windows.Forms.TextBox
        Me.lblMyField = New System.Windows.Forms.Label
        Me.lblFields = New System.Windows.Forms.Label
        Me.ldlSelected = New System.Windows.Forms.Label
        Me.CmnuListBox = New System.Windows.Forms.ContextMenu
        Me.mnuDel = New System.Windows.Forms.MenuItem
        Me.mnuDelAll = New System.Windows.Forms.MenuItem
        Me.pnlStep1 = New System.Windows.Forms.Panel
        Me.btnDelete = New System.Windows.Forms.Button
        Me.TempView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.btnCustom = New System.Windows.Forms.RadioButton
        Me.btnAllFields = New System.Windows.Forms.RadioButton
        Me.btnCorp = New System.Windows.Forms.RadioButton
        Me.btnEdu = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.pnlStep0 = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtNamePlist = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.ConfigView = New System.Windows.Forms.ListView
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.optManual = New System.Windows.Forms.RadioButton
        Me.optCurrent = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.mnuConfig = New System.Windows.Forms.ContextMenu
        Me.mnuRemove = New System.Windows.Forms.MenuItem
        Me.mnuModify = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuSpacer = New System.Windows.Forms.MenuItem
        Me.mnuAdd = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuClearAll = New System.Windows.Forms.MenuItem
        Me.pnlStep3 = New System.Windows.Forms.Panel
        Me.Label13 = New System.Windows.Forms.Label
        Me.btnAddGroup = New System.Windows.Forms.Button
        Me.txtGroup = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnRemoveGroup = New System.Windows.Forms.Button
        Me.GroupsView = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.lblGroup = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.pnlStep4 = New System.Windows.Forms.Panel
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblCGroupNum = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.lblCFieldNum = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblCPartNum = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.lblCName = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.pnlStep = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlStep2.SuspendLayout()
        Me.pnlStep1.SuspendLayout()
        Me.pnlStep0.SuspendLayout()
        Me.pnlStep3.SuspendLayout()
        Me.pnlStep4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlStep.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStep2
        '
        Me.pnlStep2.BackColor = System.Drawing.Color.White
        Me.pnlStep2.Controls.Add(Me.btnModify)
        Me.pnlStep2.Controls.Add(Me.tbrAddRemove)
        Me.pnlStep2.Controls.Add(Me.tbrUpDown)
        Me.pnlStep2.Controls.Add(Me.btnAddField)
        Me.pnlStep2.Controls.Add(Me.chkUseGroups)
        Me.pnlStep2.Controls.Add(Me.Label2)
        Me.pnlStep2.Controls.Add(Me.lstFieldsAdded)
        Me.pnlStep2.Controls.Add(Me.lstFields)
        Me.pnlStep2.Controls.Add(Me.txtMyField)
        Me.pnlStep2.Controls.Add(Me.lblMyField)
        Me.pnlStep2.Controls.Add(Me.lblFields)
        Me.pnlStep2.Controls.Add(Me.ldlSelected)
        Me.pnlStep2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlStep2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.pnlStep2.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(464, 288)
        Me.pnlStep2.TabIndex = 0
        Me.pnlStep2.Visible = False
        '
        'btnModify
        '
        Me.btnModify.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnModify.Location = New System.Drawing.Point(179, 139)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(50, 24)
        Me.btnModify.TabIndex = 43
        Me.btnModify.Text = "Edit"
        Me.ToolTip1.SetToolTip(Me.btnModify, "Click to edit Selected Fields list")
        '
        'tbrAddRemove
        '
        Me.tbrAddRemove.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrAddRemove.AutoSize = False
        Me.tbrAddRemove.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton5, Me.ToolBarButton6})
        Me.tbrAddRemove.Divider = False
        Me.tbrAddRemove.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrAddRemove.DropDownArrows = True
        Me.tbrAddRemove.ImageList = Me.ImageList1
        Me.tbrAddRemove.Location = New System.Drawing.Point(192, 129)
        Me.tbrAddRemove.Name = "tbrAddRemove"
        Me.tbrAddRemove.ShowToolTips = True
        Me.tbrAddRemove.Size = New System.Drawing.Size(24, 44)
        Me.tbrAddRemove.TabIndex = 33
        Me.tbrAddRemove.Visible = False
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.ImageIndex = 10
        Me.ToolBarButton5.Name = "ToolBarButton5"
        Me.ToolBarButton5.ToolTipText = "Add the selected field(s) [Alt + Right Arrow]"
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.ImageIndex = 9
        Me.ToolBarButton6.Name = "ToolBarButton6"
        Me.ToolBarButton6.ToolTipText = "Remove the selected field(s) [Alt + Left Arrow]"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "")
        Me.ImageList1.Images.SetKeyName(12, "")
        '
        'tbrUpDown
        '
        Me.tbrUpDown.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrUpDown.AutoSize = False
        Me.tbrUpDown.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton1, Me.ToolBarButton2, Me.ToolBarButton3, Me.ToolBarButton4})
        Me.tbrUpDown.Divider = False
        Me.tbrUpDown.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrUpDown.DropDownArrows = True
        Me.tbrUpDown.ImageList = Me.ImageList1
        Me.tbrUpDown.Location = New System.Drawing.Point(384, 104)
        Me.tbrUpDown.Name = "tbrUpDown"
        Me.tbrUpDown.ShowToolTips = True
        Me.tbrUpDown.Size = New System.Drawing.Size(24, 89)
        Me.tbrUpDown.TabIndex = 32
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.ImageIndex = 2
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.ToolTipText = "Move field to top [Alt + Page Up]"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.ImageIndex = 0
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.ToolTipText = "Move field up one [Alt + Up Arrow]"
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.ImageIndex = 1
        Me.ToolBarButton3.Name = "ToolBarButton3"
        Me.ToolBarButton3.ToolTipText = "Move field down one [Alt + Down Arrow]"
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.ImageIndex = 3
        Me.ToolBarButton4.Name = "ToolBarButton4"
        Me.ToolBarButton4.ToolTipText = "Move field to bottom [Alt + Page Down]"
        '
        'btnAddField
        '
        Me.btnAddField.BackColor = System.Drawing.Color.White
        Me.btnAddField.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddField.ForeColor = System.Drawing.SystemColors.Highlight
        Me.btnAddField.Location = New System.Drawing.Point(383, 251)
        Me.btnAddField.Name = "btnAddField"
        Me.btnAddField.Size = New System.Drawing.Size(56, 24)
        Me.btnAddField.TabIndex = 28
        Me.btnAddField.Text = "Add"
        Me.btnAddField.UseVisualStyleBackColor = False
        '
        'chkUseGroups
        '
        Me.chkUseGroups.Location = New System.Drawing.Point(280, 304)
        Me.chkUseGroups.Name = "chkUseGroups"
        Me.chkUseGroups.Size = New System.Drawing.Size(120, 24)
        Me.chkUseGroups.TabIndex = 21
        Me.chkUseGroups.Text = "Use Group Names"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(453, 23)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Please select your Participant List Fields"
        '
        'lstFieldsAdded
        '
        Me.lstFieldsAdded.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstFieldsAdded.Location = New System.Drawing.Point(240, 72)
        Me.lstFieldsAdded.Name = "lstFieldsAdded"
        Me.lstFieldsAdded.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstFieldsAdded.Size = New System.Drawing.Size(136, 158)
        Me.lstFieldsAdded.TabIndex = 4
        '
        'lstFields
        '
        Me.lstFields.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstFields.Location = New System.Drawing.Point(32, 72)
        Me.lstFields.Name = "lstFields"
        Me.lstFields.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstFields.Size = New System.Drawing.Size(136, 158)
        Me.lstFields.Sorted = True
        Me.lstFields.TabIndex = 3
        '
        'txtMyField
        '
        Me.txtMyField.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMyField.Location = New System.Drawing.Point(240, 252)
        Me.txtMyField.Name = "txtMyField"
        Me.txtMyField.Size = New System.Drawing.Size(136, 21)
        Me.txtMyField.TabIndex = 5
        '
        'lblMyField
        '
        Me.lblMyField.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMyField.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblMyField.Location = New System.Drawing.Point(240, 236)
        Me.lblMyField.Name = "lblMyField"
        Me.lblMyField.Size = New System.Drawing.Size(221, 16)
        Me.lblMyField.TabIndex = 6
        Me.lblMyField.Text = "Add a custom field"
        '
        'lblFields
        '
        Me.lblFields.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFields.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblFields.Location = New System.Drawing.Point(32, 56)
        Me.lblFields.Name = "lblFields"
        Me.lblFields.Size = New System.Drawing.Size(136, 16)
        Me.lblFields.TabIndex = 12
        Me.lblFields.Text = "Available Fields"
        Me.lblFields.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ldlSelected
        '
        Me.ldlSelected.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ldlSelected.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.ldlSelected.Location = New System.Drawing.Point(240, 56)
        Me.ldlSelected.Name = "ldlSelected"
        Me.ldlSelected.Size = New System.Drawing.Size(136, 16)
        Me.ldlSelected.TabIndex = 13
        Me.ldlSelected.Text = "Selected Fields"
        '
        'CmnuListBox
        '
        Me.CmnuListBox.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDel, Me.mnuDelAll})
        '
        'mnuDel
        '
        Me.mnuDel.Index = 0
        Me.mnuDel.Text = "Delete"
        '
        'mnuDelAll
        '
        Me.mnuDelAll.Index = 1
        Me.mnuDelAll.Text = "Delete All"
        '
        'pnlStep1
        '
        Me.pnlStep1.BackColor = System.Drawing.Color.White
        Me.pnlStep1.Controls.Add(Me.btnDelete)
        Me.pnlStep1.Controls.Add(Me.TempView)
        Me.pnlStep1.Controls.Add(Me.btnCustom)
        Me.pnlStep1.Controls.Add(Me.btnAllFields)
        Me.pnlStep1.Controls.Add(Me.btnCorp)
        Me.pnlStep1.Controls.Add(Me.btnEdu)
        Me.pnlStep1.Controls.Add(Me.Label4)
        Me.pnlStep1.Controls.Add(Me.Label3)
        Me.pnlStep1.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(464, 288)
        Me.pnlStep1.TabIndex = 19
        Me.pnlStep1.Tag = "none"
        Me.pnlStep1.Visible = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.White
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDelete.ForeColor = System.Drawing.SystemColors.Highlight
        Me.btnDelete.Location = New System.Drawing.Point(384, 250)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(64, 24)
        Me.btnDelete.TabIndex = 29
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'TempView
        '
        Me.TempView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TempView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.TempView.FullRowSelect = True
        Me.TempView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.TempView.HideSelection = False
        Me.TempView.LargeImageList = Me.ImageList1
        Me.TempView.Location = New System.Drawing.Point(216, 79)
        Me.TempView.MultiSelect = False
        Me.TempView.Name = "TempView"
        Me.TempView.Size = New System.Drawing.Size(232, 168)
        Me.TempView.SmallImageList = Me.ImageList1
        Me.TempView.TabIndex = 25
        Me.TempView.Tag = ""
        Me.TempView.UseCompatibleStateImageBehavior = False
        Me.TempView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Template"
        Me.ColumnHeader1.Width = 209
        '
        'btnCustom
        '
        Me.btnCustom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCustom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCustom.Location = New System.Drawing.Point(25, 200)
        Me.btnCustom.Name = "btnCustom"
        Me.btnCustom.Size = New System.Drawing.Size(191, 24)
        Me.btnCustom.TabIndex = 24
        Me.btnCustom.Tag = "3"
        Me.btnCustom.Text = "Custom Template"
        '
        'btnAllFields
        '
        Me.btnAllFields.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAllFields.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAllFields.Location = New System.Drawing.Point(25, 160)
        Me.btnAllFields.Name = "btnAllFields"
        Me.btnAllFields.Size = New System.Drawing.Size(191, 24)
        Me.btnAllFields.TabIndex = 23
        Me.btnAllFields.Tag = "2"
        Me.btnAllFields.Text = "Available Fields Template"
        '
        'btnCorp
        '
        Me.btnCorp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCorp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCorp.Location = New System.Drawing.Point(25, 120)
        Me.btnCorp.Name = "btnCorp"
        Me.btnCorp.Size = New System.Drawing.Size(191, 24)
        Me.btnCorp.TabIndex = 22
        Me.btnCorp.Tag = "1"
        Me.btnCorp.Text = "Corporate Template"
        '
        'btnEdu
        '
        Me.btnEdu.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEdu.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEdu.Location = New System.Drawing.Point(25, 80)
        Me.btnEdu.Name = "btnEdu"
        Me.btnEdu.Size = New System.Drawing.Size(191, 24)
        Me.btnEdu.TabIndex = 21
        Me.btnEdu.Tag = "0"
        Me.btnEdu.Text = "Education Template"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(416, 24)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Please select a Participant List Template"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(216, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(245, 16)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "My Custom Templates"
        '
        'pnlStep0
        '
        Me.pnlStep0.BackColor = System.Drawing.Color.White
        Me.pnlStep0.Controls.Add(Me.Label6)
        Me.pnlStep0.Controls.Add(Me.txtNamePlist)
        Me.pnlStep0.Controls.Add(Me.Label7)
        Me.pnlStep0.Controls.Add(Me.ConfigView)
        Me.pnlStep0.Controls.Add(Me.optManual)
        Me.pnlStep0.Controls.Add(Me.optCurrent)
        Me.pnlStep0.Controls.Add(Me.Label5)
        Me.pnlStep0.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep0.Name = "pnlStep0"
        Me.pnlStep0.Size = New System.Drawing.Size(464, 288)
        Me.pnlStep0.TabIndex = 20
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(16, 101)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(350, 14)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "How would you like to define locations and participant ranges?"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtNamePlist
        '
        Me.txtNamePlist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNamePlist.Location = New System.Drawing.Point(19, 64)
        Me.txtNamePlist.Name = "txtNamePlist"
        Me.txtNamePlist.Size = New System.Drawing.Size(284, 21)
        Me.txtNamePlist.TabIndex = 22
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(16, 47)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(282, 14)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "What would you like to name your participant list?"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ConfigView
        '
        Me.ConfigView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ConfigView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader10, Me.ColumnHeader11})
        Me.ConfigView.FullRowSelect = True
        Me.ConfigView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ConfigView.Location = New System.Drawing.Point(16, 168)
        Me.ConfigView.MultiSelect = False
        Me.ConfigView.Name = "ConfigView"
        Me.ConfigView.Size = New System.Drawing.Size(352, 112)
        Me.ConfigView.SmallImageList = Me.ImageList1
        Me.ConfigView.TabIndex = 27
        Me.ConfigView.UseCompatibleStateImageBehavior = False
        Me.ConfigView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Location"
        Me.ColumnHeader10.Width = 159
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "Participant Range"
        Me.ColumnHeader11.Width = 171
        '
        'optManual
        '
        Me.optManual.Checked = True
        Me.optManual.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optManual.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optManual.Location = New System.Drawing.Point(16, 138)
        Me.optManual.Name = "optManual"
        Me.optManual.Size = New System.Drawing.Size(408, 24)
        Me.optManual.TabIndex = 26
        Me.optManual.TabStop = True
        Me.optManual.Tag = "1"
        Me.optManual.Text = "Manually specify locations and participant ranges"
        '
        'optCurrent
        '
        Me.optCurrent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCurrent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCurrent.Location = New System.Drawing.Point(16, 117)
        Me.optCurrent.Name = "optCurrent"
        Me.optCurrent.Size = New System.Drawing.Size(384, 24)
        Me.optCurrent.TabIndex = 25
        Me.optCurrent.Tag = "0"
        Me.optCurrent.Text = "Use the current device configuration"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(424, 24)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Welcome to the Participant List Wizard"
        '
        'mnuConfig
        '
        Me.mnuConfig.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRemove, Me.mnuModify, Me.mnuSpacer, Me.mnuAdd, Me.mnuClearAll})
        '
        'mnuRemove
        '
        Me.mnuRemove.Index = 0
        Me.mnuRemove.Text = "Remove Location"
        '
        'mnuModify
        '
        Me.mnuModify.Index = 1
        Me.mnuModify.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem6, Me.MenuItem1})
        Me.mnuModify.Text = "Modify Range"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 0
        Me.MenuItem6.Text = "Change Values"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "Auto-detect"
        '
        'mnuSpacer
        '
        Me.mnuSpacer.Index = 2
        Me.mnuSpacer.Text = "-"
        '
        'mnuAdd
        '
        Me.mnuAdd.Index = 3
        Me.mnuAdd.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem3, Me.MenuItem2, Me.MenuItem5, Me.MenuItem4})
        Me.mnuAdd.Text = "Add a Location"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 0
        Me.MenuItem3.Text = "vPad Port"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "Comport"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 2
        Me.MenuItem5.Text = "USB"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "Auto-detect"
        '
        'mnuClearAll
        '
        Me.mnuClearAll.Index = 4
        Me.mnuClearAll.Text = "Clear All Locations"
        '
        'pnlStep3
        '
        Me.pnlStep3.BackColor = System.Drawing.Color.White
        Me.pnlStep3.Controls.Add(Me.Label13)
        Me.pnlStep3.Controls.Add(Me.btnAddGroup)
        Me.pnlStep3.Controls.Add(Me.txtGroup)
        Me.pnlStep3.Controls.Add(Me.Label9)
        Me.pnlStep3.Controls.Add(Me.Label8)
        Me.pnlStep3.Controls.Add(Me.btnRemoveGroup)
        Me.pnlStep3.Controls.Add(Me.GroupsView)
        Me.pnlStep3.Controls.Add(Me.lblGroup)
        Me.pnlStep3.Controls.Add(Me.Label12)
        Me.pnlStep3.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep3.Name = "pnlStep3"
        Me.pnlStep3.Size = New System.Drawing.Size(464, 288)
        Me.pnlStep3.TabIndex = 21
        Me.pnlStep3.Visible = False
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(25, 211)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(255, 32)
        Me.Label13.TabIndex = 34
        Me.Label13.Text = "Check the groups that you wish to be included in team competition."
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnAddGroup
        '
        Me.btnAddGroup.BackColor = System.Drawing.Color.White
        Me.btnAddGroup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddGroup.ForeColor = System.Drawing.SystemColors.Highlight
        Me.btnAddGroup.Location = New System.Drawing.Point(199, 159)
        Me.btnAddGroup.Name = "btnAddGroup"
        Me.btnAddGroup.Size = New System.Drawing.Size(59, 24)
        Me.btnAddGroup.TabIndex = 32
        Me.btnAddGroup.Text = "Add"
        Me.btnAddGroup.UseVisualStyleBackColor = False
        '
        'txtGroup
        '
        Me.txtGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGroup.Location = New System.Drawing.Point(56, 159)
        Me.txtGroup.Name = "txtGroup"
        Me.txtGroup.Size = New System.Drawing.Size(136, 21)
        Me.txtGroup.TabIndex = 30
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(56, 143)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(208, 16)
        Me.Label9.TabIndex = 31
        Me.Label9.Text = "Create a new group"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(16, 56)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(264, 82)
        Me.Label8.TabIndex = 29
        Me.Label8.Text = "You may optionally include Groups within your Participant List.  Participants may" & _
            " be assigned to these groups for purposes of tracking demographics and/or team co" & _
            "mpetition."
        '
        'btnRemoveGroup
        '
        Me.btnRemoveGroup.BackColor = System.Drawing.Color.White
        Me.btnRemoveGroup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemoveGroup.ForeColor = System.Drawing.SystemColors.Highlight
        Me.btnRemoveGroup.Location = New System.Drawing.Point(390, 248)
        Me.btnRemoveGroup.Name = "btnRemoveGroup"
        Me.btnRemoveGroup.Size = New System.Drawing.Size(59, 24)
        Me.btnRemoveGroup.TabIndex = 21
        Me.btnRemoveGroup.Text = "Remove"
        Me.btnRemoveGroup.UseVisualStyleBackColor = False
        '
        'GroupsView
        '
        Me.GroupsView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GroupsView.CheckBoxes = True
        Me.GroupsView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.GroupsView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.GroupsView.Location = New System.Drawing.Point(288, 72)
        Me.GroupsView.Name = "GroupsView"
        Me.GroupsView.Size = New System.Drawing.Size(160, 171)
        Me.GroupsView.TabIndex = 33
        Me.GroupsView.UseCompatibleStateImageBehavior = False
        Me.GroupsView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Group"
        Me.ColumnHeader2.Width = 138
        '
        'lblGroup
        '
        Me.lblGroup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblGroup.Location = New System.Drawing.Point(288, 56)
        Me.lblGroup.Name = "lblGroup"
        Me.lblGroup.Size = New System.Drawing.Size(160, 16)
        Me.lblGroup.TabIndex = 18
        Me.lblGroup.Text = "Included Groups"
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(8, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(453, 23)
        Me.Label12.TabIndex = 26
        Me.Label12.Text = "Add Groups to your Participant List"
        '
        'pnlStep4
        '
        Me.pnlStep4.BackColor = System.Drawing.Color.White
        Me.pnlStep4.Controls.Add(Me.Label11)
        Me.pnlStep4.Controls.Add(Me.Label10)
        Me.pnlStep4.Controls.Add(Me.GroupBox1)
        Me.pnlStep4.Enabled = False
        Me.pnlStep4.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep4.Name = "pnlStep4"
        Me.pnlStep4.Size = New System.Drawing.Size(464, 288)
        Me.pnlStep4.TabIndex = 22
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(24, 216)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(416, 64)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = resources.GetString("Label11.Text")
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(8, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(431, 23)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "Add Participant Information"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblCGroupNum)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.lblCFieldNum)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.lblCPartNum)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.lblCName)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 54)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(416, 149)
        Me.GroupBox1.TabIndex = 36
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Participant List Summary"
        '
        'lblCGroupNum
        '
        Me.lblCGroupNum.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCGroupNum.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCGroupNum.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblCGroupNum.Location = New System.Drawing.Point(160, 112)
        Me.lblCGroupNum.Name = "lblCGroupNum"
        Me.lblCGroupNum.Size = New System.Drawing.Size(112, 16)
        Me.lblCGroupNum.TabIndex = 41
        Me.lblCGroupNum.Text = "0"
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(16, 112)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(136, 25)
        Me.Label20.TabIndex = 42
        Me.Label20.Text = "Number of Groups:"
        '
        'lblCFieldNum
        '
        Me.lblCFieldNum.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCFieldNum.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCFieldNum.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblCFieldNum.Location = New System.Drawing.Point(160, 82)
        Me.lblCFieldNum.Name = "lblCFieldNum"
        Me.lblCFieldNum.Size = New System.Drawing.Size(112, 16)
        Me.lblCFieldNum.TabIndex = 39
        Me.lblCFieldNum.Text = "19"
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(16, 82)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(136, 25)
        Me.Label18.TabIndex = 40
        Me.Label18.Text = "Number of Fields:"
        '
        'lblCPartNum
        '
        Me.lblCPartNum.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCPartNum.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCPartNum.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblCPartNum.Location = New System.Drawing.Point(160, 52)
        Me.lblCPartNum.Name = "lblCPartNum"
        Me.lblCPartNum.Size = New System.Drawing.Size(88, 16)
        Me.lblCPartNum.TabIndex = 37
        Me.lblCPartNum.Text = "5"
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(16, 52)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(136, 25)
        Me.Label16.TabIndex = 38
        Me.Label16.Text = "Number of Participants:"
        '
        'lblCName
        '
        Me.lblCName.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblCName.Location = New System.Drawing.Point(84, 22)
        Me.lblCName.Name = "lblCName"
        Me.lblCName.Size = New System.Drawing.Size(231, 16)
        Me.lblCName.TabIndex = 35
        Me.lblCName.Text = "Name"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(16, 22)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(61, 25)
        Me.Label14.TabIndex = 36
        Me.Label14.Text = "Name:"
        '
        'PBar
        '
        Me.PBar.Location = New System.Drawing.Point(128, 324)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(192, 11)
        Me.PBar.TabIndex = 23
        Me.PBar.Value = 100
        Me.PBar.Visible = False
        '
        'pnlStep
        '
        Me.pnlStep.BackColor = System.Drawing.Color.White
        Me.pnlStep.Controls.Add(Me.Label1)
        Me.pnlStep.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep.Name = "pnlStep"
        Me.pnlStep.Size = New System.Drawing.Size(464, 288)
        Me.pnlStep.TabIndex = 24
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(68, 123)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(304, 48)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Please wait while loading..."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNext
        '
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(411, 316)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(64, 24)
        Me.btnNext.TabIndex = 42
        Me.btnNext.Text = "Next"
        '
        'btnBack
        '
        Me.btnBack.Enabled = False
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(344, 316)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(64, 24)
        Me.btnBack.TabIndex = 41
        Me.btnBack.Text = "Back"
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(21, 316)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 43
        Me.btnCancel.Text = "Cancel"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'frmPList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(482, 344)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.pnlStep4)
        Me.Controls.Add(Me.pnlStep3)
        Me.Controls.Add(Me.pnlStep2)
        Me.Controls.Add(Me.pnlStep)
        Me.Controls.Add(Me.pnlStep0)
        Me.Controls.Add(Me.pnlStep1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TP - PList Wiz"
        Me.pnlStep2.ResumeLayout(False)
        Me.pnlStep2.PerformLayout()
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep0.ResumeLayout(False)
        Me.pnlStep0.PerformLayout()
        Me.pnlStep3.ResumeLayout(False)
        Me.pnlStep3.PerformLayout()
        Me.pnlStep4.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.pnlStep.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
