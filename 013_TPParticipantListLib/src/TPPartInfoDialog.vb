' Presents a participant list file in a DataGridView so it can be viewed, edited, checked and
' saved back. A path given to ShowPartInfoDialog, or one picked through the open dialog, is read
' by LoadPartList, which turns the XML header items into grid columns and each participant element
' into a row. The grid is then edited through the menus and context menus, and it is saved through
' ConvertToXml after CheckDupIDs and CheckValidVoteWeight both pass. The mouse-down handler
' records the clicked row and column in m_iRow and m_iCol and switches the grid's selection mode,
' and later actions such as paste, freeze, add field and rename read those fields. UpdateCounts
' caches selection counts that the menu-enabling handlers read, so it has to run after the
' selection changes for those menus to be right. Any cell edit clears m_ChangesSaved, and the
' closing handler offers a save while it is clear.
#Region " Imports "

Imports TPParticipantListLib.DataMethods
Imports TPParticipantListLib.Language
Imports System.IO

#End Region

''' <summary>
''' The form treats grid column indexes 0 and 1 as the location and device-number columns.
''' LoadPartList makes them read-only when more columns follow, cut and clear leave them untouched,
''' and the menu handlers turn cut and paste off while any of their cells is selected. Columns from
''' index 2 on hold fields, named with a "fld-" prefix, and groups, which are checkbox columns named
''' with a "grp-" prefix.
''' </summary>
Public Class TPPartInfoDialog
    Inherits System.Windows.Forms.Form

#Region " Variables "

    '/**
    'Used to keep the last row selected even after the mouse is not over it
    '// </summary>
    Private m_oldRow As Integer = 0

    '/**
    'Used to keep the last column selected even after the mouse is not over it
    '// </summary>
    Private m_oldCol As Integer = 2

    '/**
    'The row count used to reset the row header when a user inserts or deletes a row
    '// </summary>
    Private m_iRowCount As Integer

    '/**
    'Location of the list being edited
    '// </summary>
    Private m_sListPath As String

    '/**
    'Hash of all the Headers that are used for the list
    '// </summary>
    Private m_oHeadersHash As Hashtable = New Hashtable

    '/**
    'Used to determine if the changes have been saved when a
    '// user hits the Done button, the Exit menu item, or
    '// tries to import or open a new list without saving it
    '// </summary>
    Private m_ChangesSaved As Boolean = True

    '/**
    'set the styles used by the datagrid
    '// </summary>
    Public GroupStyle As DataGridViewCellStyle = New DataGridViewCellStyle
    Public FrozenStyle As DataGridViewCellStyle = New DataGridViewCellStyle
    Public NormalStyle As DataGridViewCellStyle = New DataGridViewCellStyle
    ''' <summary>
    ''' SetGroupStyles sets the colours of all four styles. DuplicateStyle marks both repeated
    ''' device IDs and out-of-range voting weights, and the checks put NormalStyle back on cells
    ''' that pass.
    ''' </summary>
    Public DuplicateStyle As DataGridViewCellStyle = New DataGridViewCellStyle

    '/**
    'Used to Show a Message to a user when they have a duplicate Device IDs
    '// </summary>
    Private m_DupIDsFound As Boolean

    '/**
    'Used to remind the user if a member has an invalid Voting Weight field value
    '// </summary>
    Private m_InvalidWeight As Boolean

    ''' <summary>
    ''' Row and column of the last mouse-down on a cell or header, with -1 for a header. Paste uses
    ''' them as its start when one cell is selected, freeze and rename act on column m_iCol, adding
    ''' a field inserts at m_iCol (raised to at least 2), and adding a row unselects row m_iRow.
    ''' ClearVars sets both to 0, and mnuGetDelText sets them to row 0, column 2.
    ''' </summary>
    Private m_iRow As Integer
    Private m_iCol As Integer

    '/**
    'For Freezing and Unfreezing column frozen, we only need one level of undo
    '// </summary>
    Private m_iFrozenCol As Integer

    '/**
    'variables that track the grid and selection counts
    '// </summary>
    Private m_iColCnt As Integer
    ''' <summary>
    ''' UpdateCounts refreshes these snapshots. MenuConfigurations, the mouse-up handler and paste
    ''' read them instead of querying the grid, so they lag behind any selection change made after
    ''' the last UpdateCounts call.
    ''' </summary>
    Private m_iRowCnt As Integer
    Private m_iSelCellCnt As Integer
    Private m_iCellCnt As Integer
    Private m_iSelRowCnt As Integer
    Private m_iSelColCnt As Integer
    ''' <summary>
    ''' True when the selected-cell count equals columns times rows. On an empty grid both are 0, so
    ''' it also reads True there, and paste then returns without doing anything.
    ''' </summary>
    Private m_bAllSelected As Boolean = False

    '/**
    'Used to track the last index of each location for adding participants
    '// </summary>
    Private m_LastRowOfLocHash As Hashtable = New Hashtable

#End Region

#Region " Form Interface "

    ''' <summary>
    ''' The language table is loaded before InitializeComponent and SetFormText, because SetFormText
    ''' reads every caption from Language.DISPLAYTEXT.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Set the language variables
        If Language.DISPLAYTEXT.Count <= 0 Then
            Language.InitLanguage()
        End If

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'set the form text
        SetFormText()

        'Set Group Style
        SetGroupStyles()

        ' Import, Edit and Save stay disabled until LoadPartList reads a file successfully and
        ' enables them.
        MnuImport.Enabled = False
        MnuEdit.Enabled = False
        mnuSave.Enabled = False
    End Sub

    ''' <summary>
    ''' A non-empty path is kept only if it names an existing file; otherwise m_sListPath keeps its
    ''' current value. On a new instance that value is Nothing, which VB compares equal to "", so it
    ''' counts as no list.
    ''' </summary>
    Public Function ShowPartInfoDialog(Optional ByVal ListPath As String = "") As Boolean

        If Not ListPath = "" Then
            If File.Exists(ListPath) Then
                m_sListPath = ListPath
            End If
        Else : m_sListPath = ""
        End If
        ' The timer is started before ShowDialog because ShowDialog blocks until the form closes.
        ' Its first tick runs inside the modal loop, so the list is loaded, or a file is asked
        ' for, while the form is on screen.
        tmrOpen.Start()
        ShowDialog()

    End Function

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Rebuilds the grid from a participant list file. Header items become columns in file order,
    ''' and oHeadersCountHash maps each header name to its 1-based column position. Participants
    ''' become DataGridViewRows whose cells are found through that map, and all rows go in at once
    ''' with AddRange. On success the menus are enabled, row headers are numbered, the first row is
    ''' selected and m_ChangesSaved is set to True.
    ''' </summary>
    Private Sub LoadPartList(ByVal Path As String)
        Dim oList As New System.Xml.XmlDocument
        Dim oNode As System.Xml.XmlElement
        Dim oChildNode As System.Xml.XmlElement
        Dim oSubNode As System.Xml.XmlElement
        Dim oAttNode As System.Xml.XmlAttribute
        Dim oHeadersCountHash As New Hashtable
        Dim iHeaderCount As Integer
        Dim oRows() As DataGridViewRow
        Dim sHeader As String
        Dim bIsGroup As Boolean = False
        Dim oGrpCol As New DataGridViewCheckBoxColumn

        'Clear current locations
        m_LastRowOfLocHash.Clear()

        'Clear all checked Groups
        m_aCheckedGroups.Clear()

        'SetUI
        PLGridView.Visible = False
        ' The grid is hidden for the rebuild, and DoEvents lets the hide repaint before the
        ' clearing and loading run on the UI thread.
        Application.DoEvents()
        'Clear All Columns and Rows and a few Variables
        PLGridView.Rows.Clear()
        PLGridView.Columns.Clear()
        oHeadersCountHash.Clear()
        ' m_oHeadersHash is rebuilt from this file's header items, so names from a previous list
        ' play no part in later adds or renames.
        m_oHeadersHash.Clear()
        PLGridView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        m_iRowCount = 0
        If PLGridView.Rows.Count >= 1 Then
            PLGridView.RowCount = 0
        End If
        'Now load the new information
        Try
            ' With no resolver, Load does not fetch external resources such as a DTD or external
            ' entities that the file refers to.
            oList.XmlResolver = Nothing
            oList.Load(Path)
        Catch ex As Exception
            ' If the file cannot be read or parsed, the user is told and the method returns with
            ' the grid emptied and still hidden. The menus that need a list are turned off, so
            ' the empty grid cannot be saved over the file; the saved flag is left as it was.
            MessageBox.Show(ex.Message)
            MnuImport.Enabled = False
            MnuEdit.Enabled = False
            mnuSave.Enabled = False
            oHeadersCountHash = Nothing
            oGrpCol = Nothing
            oList = Nothing
            Exit Sub
        End Try

        ' Only the root's "headeritems" and "participants" children are read, and each child is
        ' taken as an XmlElement. Rows are built from the current column set, so the header items
        ' must come before the participants in the file.
        For Each oNode In oList.DocumentElement.ChildNodes
            'Get Headers and Create First row if items
            Select Case oNode.Name
                Case "headeritems"

                    ' Within the header loop iHeaderCount is a 1-based column position. The third
                    ' item gets 3, and its cells are later reached at index 3 - 1 = 2.
                    iHeaderCount = 1
                    For Each oChildNode In oNode.ChildNodes
                        Select Case oChildNode.Name
                            Case "item"
                                'Store Header and Location
                                oHeadersCountHash.Add(oChildNode.InnerText, iHeaderCount)
                                ' This Add and the one just above both throw an ArgumentException
                                ' when a header name appears twice, which leaves LoadPartList with
                                ' the grid still hidden.
                                m_oHeadersHash.Add(oChildNode.InnerText, oChildNode.InnerText.ToUpper)
                                'Check for header type and check for checked groups
                                For Each oAttNode In oChildNode.Attributes
                                    ' Attributes are read in document order. "type" creates the
                                    ' column, and "checked" records the name in m_aCheckedGroups
                                    ' whatever the type.
                                    Select Case oAttNode.Name
                                        Case "type"
                                            Select Case oAttNode.Value
                                                Case "field"
                                                    ' The column name keeps the raw header with the
                                                    ' "fld-" prefix, and only the header text is
                                                    ' translated, when DISPLAYTEXT has an entry for the
                                                    ' name. CheckDupIDs and CheckValidVoteWeight find
                                                    ' their columns by these names, "fld-Device ID" and
                                                    ' "fld-Voting Weight".
                                                    If Not Language.DISPLAYTEXT(oChildNode.InnerText) = Nothing Then
                                                        PLGridView.Columns.Add("fld-" & oChildNode.InnerText, CStr(Language.DISPLAYTEXT(oChildNode.InnerText)))

                                                    Else
                                                        PLGridView.Columns.Add("fld-" & oChildNode.InnerText, oChildNode.InnerText)
                                                    End If
                                                    ' Indexing with iHeaderCount - 1 assumes each
                                                    ' earlier item added exactly one column, so that it
                                                    ' lands on the column just added.
                                                    PLGridView.Columns(iHeaderCount - 1).CellTemplate.Style = NormalStyle
                                                ' A group becomes a checkbox column appended at the
                                                ' end, sized to its header and named with the "grp-"
                                                ' prefix. Its header text is the raw name, not a
                                                ' translation.
                                                Case "group"
                                                    oGrpCol = New DataGridViewCheckBoxColumn
                                                    oGrpCol.HeaderText = oChildNode.InnerText
                                                    PLGridView.Columns.Insert(PLGridView.Columns.Count, oGrpCol)
                                                    PLGridView.Columns(iHeaderCount - 1).CellTemplate.Style = GroupStyle
                                                    PLGridView.Columns(iHeaderCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
                                                    PLGridView.Columns(iHeaderCount - 1).Name = "grp-" & oChildNode.InnerText
                                            End Select
                                        Case "checked"
                                            ' CBool accepts "True" and "False" as well as numeric
                                            ' strings; other text throws an InvalidCastException.
                                            If CBool(oAttNode.Value) = True Then
                                                m_aCheckedGroups.Add(oChildNode.InnerText)
                                            End If
                                    End Select
                                Next
                                iHeaderCount += 1
                        End Select
                    Next

                Case "participants"
                    'Get the Row Count
                    For Each oAttNode In oNode.Attributes
                        Select Case oAttNode.Name
                            Case "count"
                                ' The count attribute sizes the row array: count="3" gives ReDim
                                ' oRows(2), which holds slots 0 to 2. CDbl before CInt lets a
                                ' value such as "3.0" through. The array needs exactly one slot
                                ' per child node of participants, since every child fills a slot
                                ' and AddRange takes the whole array.
                                ReDim oRows(CInt(CDbl(oAttNode.Value) - 1))
                        End Select
                    Next
                    ' From here on, iHeaderCount is reused as the 0-based row index.
                    iHeaderCount = 0
                    'Cycle through participants
                    For Each oChildNode In oNode.ChildNodes
                        ' A row is created for each child node, whatever its name, and CreateCells
                        ' sizes it to the columns built from the header items.
                        oRows(iHeaderCount) = New DataGridViewRow
                        oRows(iHeaderCount).CreateCells(PLGridView)
                        'Cycle through participant tags
                        Select Case oChildNode.Name
                            Case "participant"
                                For Each oAttNode In oChildNode.Attributes
                                    Select Case oAttNode.Name
                                        ' For the value "Auto" the location cell shows the
                                        ' translated "plwiz-Auto" text. m_LastRowOfLocHash is
                                        ' keyed by the raw attribute value and overwritten on each
                                        ' later row, so it ends up holding the last row index per
                                        ' location: locations A, A, B on rows 0, 1, 2 give A→1 and
                                        ' B→2.
                                        Case "location"
                                            If oHeadersCountHash.Contains("Location") Then
                                                If oAttNode.Value = "Auto" Then
                                                    oRows(iHeaderCount).Cells.Item(oHeadersCountHash.Item("Location") - 1).Value = Language.DISPLAYTEXT("plwiz-Auto")
                                                Else
                                                    oRows(iHeaderCount).Cells.Item(oHeadersCountHash.Item("Location") - 1).Value = oAttNode.Value
                                                End If
                                                If oChildNode.HasAttribute("location") Then
                                                    If m_LastRowOfLocHash.Contains(oChildNode.GetAttribute("location")) Then
                                                        m_LastRowOfLocHash.Item(oChildNode.GetAttribute("location")) = iHeaderCount
                                                    Else
                                                        m_LastRowOfLocHash.Add(oChildNode.GetAttribute("location"), iHeaderCount)
                                                    End If
                                                End If

                                            End If
                                        ' The unit id fills the "Device #" column and, like the
                                        ' location, shows "Auto" as its translation.
                                        Case "unitid"
                                            If oHeadersCountHash.Contains("Device #") Then
                                                If oAttNode.Value = "Auto" Then
                                                    oRows(iHeaderCount).Cells.Item(oHeadersCountHash.Item("Device #") - 1).Value = Language.DISPLAYTEXT("plwiz-Auto")
                                                Else
                                                    oRows(iHeaderCount).Cells.Item(oHeadersCountHash.Item("Device #") - 1).Value = oAttNode.Value
                                                End If
                                            End If
                                        ' The id attribute fills the "Device ID" column, which is
                                        ' the value CheckDupIDs later compares.
                                        Case "id"
                                            If oHeadersCountHash.Contains("Device ID") Then
                                                oRows(iHeaderCount).Cells.Item(oHeadersCountHash.Item("Device ID") - 1).Value = oAttNode.Value
                                            End If
                                    End Select
                                Next
                                ' Child elements are mapped to fixed header names, and "custom"
                                ' and "group" take their header from the name attribute. An
                                ' element with no mapping leaves sHeader as "", and a cell is
                                ' filled only if a header of that name exists. The child element
                                ' "id" maps to "Student ID", unlike the id attribute above.
                                For Each oSubNode In oChildNode
                                    sHeader = ""
                                    bIsGroup = False
                                    Select Case oSubNode.Name
                                        Case "firstname"
                                            sHeader = "First Name"
                                        Case "lastname"
                                            sHeader = "Last Name"
                                        Case "weight"
                                            sHeader = "Voting Weight"
                                        Case "address1"
                                            sHeader = "Address 1"
                                        Case "address2"
                                            sHeader = "Address 2"
                                        Case "city"
                                            sHeader = "City"
                                        Case "stateprovince"
                                            sHeader = "State/Province"
                                        Case "zippostalcode"
                                            sHeader = "Zip/Postal Code"
                                        Case "country"
                                            sHeader = "Country"
                                        Case "phone"
                                            sHeader = "Phone"
                                        Case "mobile"
                                            sHeader = "Mobile"
                                        Case "fax"
                                            sHeader = "Fax"
                                        Case "company"
                                            sHeader = "Company"
                                        Case "title"
                                            sHeader = "Title"
                                        Case "email"
                                            sHeader = "Email"
                                        Case "department"
                                            sHeader = "Department"
                                        Case "id"
                                            sHeader = "Student ID"
                                        Case "custom", "group"
                                            If oSubNode.Name = "group" Then
                                                bIsGroup = True
                                            End If
                                            For Each oAttNode In oSubNode.Attributes
                                                Select Case oAttNode.Name
                                                    Case "name"
                                                        sHeader = oAttNode.Value
                                                End Select
                                            Next
                                    End Select
                                    ' Values are written only for headers listed in headeritems.
                                    ' Group cells are checked only for the exact text "True"; any
                                    ' other text, including "true", leaves them unchecked.
                                    If oHeadersCountHash.Contains(sHeader) Then
                                        If bIsGroup = False Then
                                            oRows(iHeaderCount).Cells.Item(oHeadersCountHash.Item(sHeader) - 1).Value = oSubNode.InnerText
                                        Else
                                            If oSubNode.InnerText = "True" Then
                                                oRows(iHeaderCount).Cells.Item(oHeadersCountHash.Item(sHeader) - 1).Value = True
                                            Else
                                                oRows(iHeaderCount).Cells.Item(oHeadersCountHash.Item(sHeader) - 1).Value = False
                                            End If
                                        End If
                                    End If
                                Next
                                ' Loaded rows get ContextMenuStrip1 here, because the RowsAdded
                                ' handler sets the menu only on the first row of a batch, and
                                ' these rows all go in through one AddRange.
                                oRows(iHeaderCount).ContextMenuStrip = Me.ContextMenuStrip1
                        End Select

                        iHeaderCount += 1

                    Next

            End Select
        Next
        PLGridView.Rows.AddRange(oRows)
        ' Columns 0 and 1 are made read-only only when at least one more column follows them, so a
        ' list with two or fewer columns leaves them editable.
        If PLGridView.Columns.Count > 2 Then
            PLGridView.Columns(0).ReadOnly = True
            PLGridView.Columns(1).ReadOnly = True
        End If

        If PLGridView.Columns.Count > 2 Then
            PLGridView.Columns(0).ReadOnly = True
            PLGridView.Columns(1).ReadOnly = True
        End If
        ' Sorting is turned off on every column, so rows stay in file order; the row indexes in
        ' m_LastRowOfLocHash depend on that order. NotSortable also permits the FullColumnSelect
        ' mode the mouse handlers switch to, which DataGridView refuses while any column is
        ' automatically sortable.
        PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
        For iHeaderCount = 0 To PLGridView.Columns.Count - 1
            PLGridView.Columns(iHeaderCount).SortMode = DataGridViewColumnSortMode.NotSortable
            PLGridView.Columns(iHeaderCount).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Next
        ' m_iRowCount was reset to 0 above, so UpdateRowCount numbers every row header starting
        ' from 1.
        UpdateRowCount()
        'Update UI
        PLGridView.Visible = True
        MnuImport.Enabled = True
        MnuEdit.Enabled = True
        mnuSave.Enabled = True
        ' A fresh load counts as saved, so closing straight away asks nothing.
        m_ChangesSaved = True
        ' When rows are present, the grid switches to full-row mode and selects row 0.
        If PLGridView.Rows.Count > 0 Then
            PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            PLGridView.Rows(0).Selected = True
        End If

        'Clear Variables
        UpdateCounts()
        oRows = Nothing
        oList = Nothing
        oNode = Nothing
        oChildNode = Nothing
        oSubNode = Nothing
        oAttNode = Nothing
    End Sub

    ''' <summary>
    ''' Sets every caption from Language.DISPLAYTEXT. Menu-bar and context-menu items for the same
    ''' action share a key or copy each other's text, so one translation covers both.
    ''' </summary>
    Private Sub SetFormText()
        'Set Object Text
        lblWait.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Loading"))
        ctxtCut.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Cut"))
        ctxtCopy.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Copy"))
        ctxtPaste.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Paste"))
        ctxtClear.Text = CStr(Language.DISPLAYTEXT("InfoDlg-ClearContents"))
        ctxtSetToAuto.Text = CStr(Language.DISPLAYTEXT("InfoDlg-SetToAuto"))
        CutctxtToolStripMenuItem.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Cut"))
        CopyctxtToolStripMenuItem.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Copy"))
        PastectxtToolStripMenuItem.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Paste"))
        ClearAllContentToolStripMenuItem.Text = CStr(Language.DISPLAYTEXT("InfoDlg-ClearContents"))

        ctxtAddFieldOrGrp.Text = CStr(Language.DISPLAYTEXT("InfoDlg-AddFieldOrGrp"))
        mnuAddFieldOrGrp.Text = ctxtAddFieldOrGrp.Text
        ctxtRenameField.Text = CStr(Language.DISPLAYTEXT("InfoDlg-RenameField"))
        mnuRenameField.Text = ctxtRenameField.Text
        RemoveFieldGroupToolStripMenuItem.Text = CStr(Language.DISPLAYTEXT("InfoDlg-RemoveField"))
        mnuRemoveField.Text = RemoveFieldGroupToolStripMenuItem.Text
        IncludeInTeamCompetitionToolStripMenuItem.Text = CStr(Language.DISPLAYTEXT("InfoDlg-IncludeTeam"))
        ctxtAddRow.Text = CStr(Language.DISPLAYTEXT("InfoDlg-AddRow"))
        mnuAddRow.Text = ctxtAddRow.Text
        ' The freeze items start with the "InfoDlg-FreezeCol" text. Freeze_Column tells freeze
        ' from unfreeze by comparing the clicked item's text with this key and with the unfreeze
        ' key.
        ctxtFreezeCol.Text = CStr(Language.DISPLAYTEXT("InfoDlg-FreezeCol"))

        MnuFile.Text = CStr(Language.DISPLAYTEXT("InfoDlg-File"))
        mnuOpen.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Open"))
        mnuSave.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Save"))
        mnuSaveAs.Text = CStr(Language.DISPLAYTEXT("InfoDlg-SaveAs"))
        mnuReturn.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Exit"))

        MnuEdit.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Edit"))
        mnuCut.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Cut"))
        mnuCopy.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Copy"))
        mnuPaste.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Paste"))
        mnuClear.Text = CStr(Language.DISPLAYTEXT("InfoDlg-ClearContents"))
        mnuSelectAll.Text = CStr(Language.DISPLAYTEXT("InfoDlg-SelectAll"))
        mnuFreeze.Text = CStr(Language.DISPLAYTEXT("InfoDlg-FreezeCol"))

        MnuImport.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Import"))
        mnuGetDelText.Text = CStr(Language.DISPLAYTEXT("InfoDlg-XlDel"))

        ' lblTips starts with the open-list prompt, which _MouseLeave restores while no list is
        ' open.
        lblTips.Text = CStr(Language.DISPLAYTEXT("InfoDlg-TTipOpenList"))

        Me.Text = CStr(Language.DISPLAYTEXT("InfoDlg-PartInfo"))
        btnDone.Text = CStr(Language.DISPLAYTEXT("Done"))
        btnCancel.Text = CStr(Language.DISPLAYTEXT("Cancel"))

        mnuAddField.Text = CStr(Language.DISPLAYTEXT("InfoDlg-AddField"))
        ctxtAddField.Text = mnuAddField.Text
        mnuAddGrp.Text = CStr(Language.DISPLAYTEXT("InfoDlg-AddGrp"))
        ctxtAddGrp.Text = mnuAddGrp.Text
    End Sub

#End Region

#Region " Event Handlers "

    '/**
    'If a user selects a cell in the id or location field
    'set the select mode to full row select so that they 
    'can only access the ID or location field. If they select
    'a value field, set the select mode to CellSelect so that
    'the individual cell can be selected
    '// </summary>
    Private Sub PLGridView_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PLGridView.CellEnter
        ' Entering a cell in column 0 or 1 switches the grid to FullRowSelect and straight back to
        ' the mode it had, with the stored mode converted back through CInt. Cells from column 2
        ' on are left alone.
        If e.ColumnIndex < 2 Then
            Dim temp As Object = PLGridView.SelectionMode
            PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            PLGridView.SelectionMode = CInt(temp)

        End If
    End Sub

    '/**
    'Use the CellMouseDown Event to track the row and
    'column of the cell that is clicked down on
    '// </summary>
    Private Sub pl_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PLGridView.CellMouseDown, PLGridView.ColumnHeaderMouseClick
        ' Runs on a cell mouse-down and on a column-header click; a header click arrives with
        ' RowIndex -1, and a row-header click with ColumnIndex -1. The first Select picks a
        ' selection mode from where the click landed. The button Select then adjusts the selection
        ' and, for a right click, the grid-level context menu, and UpdateCounts refreshes the
        ' cached counts at the end.
        m_iRow = e.RowIndex
        m_iCol = e.ColumnIndex
        ' If user clicks on lefmost corner, left click will select all cells
        ' Right Click create context menu and if cells are deselected, will reselect cell that is being selected
        ' must capture selected row/column count of the cell that is touched when mouse is pressed down so it can be reselected on mouse up
        If e.ColumnIndex = -1 AndAlso e.RowIndex = -1 Then
            ' A click on the top-left corner selects every cell in cell mode and sets the cell
            ' menu, and the rest of the handler is skipped.
            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
            PLGridView.SelectAll()
            PLGridView.ContextMenuStrip = Me.ContextMenuStrip1
            Exit Sub
        Else
            Select Case e.ColumnIndex
                ' In the location and device-number columns, a header click selects by column and
                ' a cell click selects by row.
                Case 0, 1
                    'set all cells in row selected if left click
                    If e.RowIndex = -1 Then
                        PLGridView.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
                    Else
                        PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    End If
            Case Else
                    'set all cells in column selected if left click
                    PLGridView.Columns(0).Selected = False
                    PLGridView.Columns(1).Selected = False
                    If e.RowIndex = -1 Then
                        PLGridView.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
                    ElseIf (e.RowIndex >= 0 And e.ColumnIndex > 1) Then
                        If PLGridView.Item(e.ColumnIndex, e.RowIndex).Selected = False Then
                            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                        End If
                    End If
            End Select

            'Same as SelectionMode except Value field as selectionmode (e.ColumnIndex > 1)  SelectionMode must first be set on the click
            Select Case e.Button
                ' On a left click, m_oldCol follows the click, or becomes 2 for a row-header
                ' click. A header click on a value column selects that whole column, and a value
                ' cell selects by cell. A fixed-column cell or a row header selects its row and
                ' records it in m_oldRow.
                Case MouseButtons.Left
                    If e.ColumnIndex = -1 Then
                        m_oldCol = 2
                    Else
                        m_oldCol = e.ColumnIndex
                    End If
                    If e.RowIndex = -1 Then
                        m_oldRow = 0
                        If e.ColumnIndex > 1 Then
                            PLGridView.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
                            PLGridView.Columns.Item(e.ColumnIndex).Selected = True
                        Else
                            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                        End If
                    ElseIf e.RowIndex <> -1 AndAlso e.ColumnIndex > 1 Then
                        PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                    Else
                        PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        PLGridView.Rows.Item(e.RowIndex).Selected = True
                        m_oldRow = e.RowIndex
                    End If
                ' On a right click, a column header gets ColumnCtxtMenu and a row header gets
                ' ContextMenuStrip1. On cells the grid-level menu is left as it is, and each row's
                ' own ContextMenuStrip1 serves them. ColumnCtxtMenu_Closed clears the menu set
                ' here once it closes.
                Case MouseButtons.Right
                    If e.RowIndex = -1 AndAlso e.ColumnIndex > -1 Then
                        PLGridView.ContextMenuStrip = Me.ColumnCtxtMenu
                    ElseIf e.RowIndex > -1 AndAlso e.ColumnIndex = -1 Then ' Row header
                        PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        PLGridView.ContextMenuStrip = Me.ContextMenuStrip1
                    Else
                        If e.ColumnIndex = 0 OrElse e.ColumnIndex = 1 Then
                            PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        Else 'Value Cell
                            If Not PLGridView.Item(e.ColumnIndex, e.RowIndex).Selected Then
                                PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                            End If

                        End If
                    End If

                    ' The selection is then fitted to the mode, so that the menu acts on what was
                    ' clicked.
                    Select Case PLGridView.SelectionMode
                        'If selection mode is cell, select cell(range) or deselect all other cells
                        Case DataGridViewSelectionMode.CellSelect
                            ' An unselected cell replaces the whole selection, while a cell
                            ' already inside the selection leaves it alone. Cells are unselected
                            ' one at a time from index 0, because SelectedCells shrinks as each
                            ' one is cleared.
                            If Not PLGridView.Item(e.ColumnIndex, e.RowIndex).Selected Then
                                While PLGridView.SelectedCells.Count <> 0
                                    PLGridView.SelectedCells(0).Selected = False
                                End While
                                PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                                PLGridView.Item(e.ColumnIndex, e.RowIndex).Selected = True
                            End If
                            'If selectionmode is row
                            'deselect any row that is not the row being clicked (including on column select)
                            'but if more than 1 row was selected then allow user to select muliple rows
                        Case DataGridViewSelectionMode.FullRowSelect
                            If e.RowIndex > -1 Then
                                ' The previously recorded row is unselected only when fewer than
                                ' two rows are selected, so a multi-row selection built before the
                                ' click is kept.
                                If e.RowIndex <> m_oldRow AndAlso PLGridView.SelectedRows.Count < 2 Then
                                    PLGridView.Rows.Item(m_oldRow).Selected = False
                                    If e.RowIndex = -1 Then
                                        m_oldRow = 0
                                    Else
                                        m_oldRow = e.RowIndex
                                    End If
                                End If
                                PLGridView.Rows.Item(e.RowIndex).Selected = True
                            End If

                            'If selectionmode is column
                            'deselect any column that is not the column being clicked (including on rowselect)
                            'but if more than 1 row was selected then allow user to select muliple columns
                        Case DataGridViewSelectionMode.FullColumnSelect
                            ' If m_oldCol no longer indexes a column, Columns.Item throws, and the
                            ' Catch then records the clicked column and selects it instead.
                            Try
                                If e.ColumnIndex <> m_oldCol Then
                                    If PLGridView.SelectedColumns.Count < 2 Then
                                        PLGridView.Columns.Item(m_oldCol).Selected = False
                                        If e.ColumnIndex = -1 Then
                                            m_oldCol = 2
                                        Else
                                            m_oldCol = e.ColumnIndex
                                        End If
                                    End If
                                End If
                                If e.ColumnIndex > -1 Then
                                    PLGridView.Columns.Item(e.ColumnIndex).Selected = True
                                End If
                            Catch
                                m_oldCol = e.ColumnIndex
                                PLGridView.Columns.Item(e.ColumnIndex).Selected = True
                            End Try
                    End Select
            End Select
        End If
        ' The cached counts are refreshed after each mouse-down, since the menu handlers read only
        ' the cached values.
        UpdateCounts()

    End Sub

    '/**
    'Create the cell styles used by the grid
    '// </summary>
    Private Sub SetGroupStyles()
        ' Group cells are blue, frozen cells aqua, normal cells white and flagged cells yellow.
        ' All four styles share the same pale-yellow selection background and black selection
        ' text.
        With GroupStyle
            .BackColor = Color.FromArgb(51, 153, 255)
            .SelectionBackColor = Color.FromArgb(251, 230, 148)
            .SelectionForeColor = Color.Black
        End With
        With FrozenStyle
            .BackColor = Color.Aqua
            .SelectionBackColor = Color.FromArgb(251, 230, 148)
            .SelectionForeColor = Color.Black
        End With
        With NormalStyle
            .BackColor = Color.White
            .SelectionBackColor = Color.FromArgb(251, 230, 148)
            .SelectionForeColor = Color.Black
        End With
        With DuplicateStyle
            .BackColor = Color.Yellow
            .SelectionBackColor = Color.FromArgb(251, 230, 148)
            .SelectionForeColor = Color.Black
        End With
    End Sub

    '/**
    'Convert the information to Xml
    '// </summary>
    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDone.Click

        ' Done saves and then closes when a list is open; with no list it closes straight away.
        ' Device IDs are checked before voting weights, and each check shows its own message. A
        ' failure sets m_ChangesSaved to False and returns with the dialog still open. A path
        ' whose last four characters are not ".tpp", in any case, gets ".tpp" appended first:
        ' "club.TPP" is kept, while "club.xml" becomes "club.xml.tpp".
        If m_sListPath <> "" Then
            If m_sListPath.Substring(m_sListPath.Length - 4, 4).ToLower = ".tpp" Then
                If CheckDupIDs(True) = False Then
                    If CheckValidVoteWeight(True) = False Then
                        ConvertToXml(PLGridView, m_sListPath)
                        m_ChangesSaved = True
                    Else : m_ChangesSaved = False
                        Exit Sub
                    End If
                Else : m_ChangesSaved = False
                    Exit Sub
                End If
            Else : m_sListPath = m_sListPath & ".tpp"
                If CheckDupIDs(True) = False Then
                    If CheckValidVoteWeight(True) = False Then
                        ConvertToXml(PLGridView, m_sListPath)
                        m_ChangesSaved = True
                    Else : m_ChangesSaved = False
                        Exit Sub
                    End If
                Else : m_ChangesSaved = False
                    Exit Sub
                End If
            End If
        End If

        ' Closing fires the Closing handler, which asks nothing after a successful save because
        ' m_ChangesSaved is then True.
        m_oHeadersHash.Clear()
        MyBase.Close()
    End Sub

    '/**
    'Update the row header count so that the user knows the 
    'number of participants in the participant list
    '// </summary>
    Private Sub UpdateRowCount()
        ' Headers are renumbered only when the grid holds more rows than m_iRowCount. After a load
        ' of 10 rows (count 0), they read 1 to 10 and the count becomes 10; an 11th row then
        ' renumbers all 11. When the row count falls, nothing is renumbered and m_iRowCount keeps
        ' the larger value.
        Dim iRowCnt As Integer
        If m_iRowCount < PLGridView.Rows.Count Then
            'Update the Row count
            For iRowCnt = 0 To PLGridView.Rows.Count - 1
                PLGridView.Rows(iRowCnt).HeaderCell.Value = CStr(iRowCnt + 1)

            Next
            m_iRowCount = PLGridView.Rows.Count
            ' The row-header width is refitted to all header labels after renumbering.
            PLGridView.AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders)
        End If
    End Sub

    '/**
    'Recheck the device ids and voting weights when a cell value changes
    '// </summary>
    Private Sub PLGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PLGridView.CellValueChanged
        ' Each edit reruns the duplicate-ID check without a message, which restyles the ID column.
        ' Weights are rechecked only while m_InvalidWeight is set by an earlier check, so flagged
        ' weights lose their highlight as they are corrected.
        Me.CheckDupIDs(False)
        If m_InvalidWeight = True Then
            Me.CheckValidVoteWeight(False)
        End If
        ' Any value change marks the list unsaved, including writes made by paste, cut, clear and
        ' add row.
        m_ChangesSaved = False
    End Sub

    '/**
    'Check changes saved if the user clicks the close button
    '// </summary>
    Private Sub TPPartInfoDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' While changes are unsaved, the user is asked Yes or No. Yes commits any open edit, then
        ' checks and saves as Done does. A confirmation follows a save, and after a failed check
        ' e.Cancel keeps the form open. No closes without saving. mnuOpen_Click calls this handler
        ' with its own CancelEventArgs to reuse the same prompt.
        If m_ChangesSaved = False Then
            Dim DialogResult As DialogResult = MessageBox.Show(CType(DISPLAYTEXT("InfoDlg-MsgSaveChanges"), String), CType(DISPLAYTEXT("InfoDlg-PartInfo"), String), MessageBoxButtons.YesNo)
            Console.WriteLine(DialogResult)
            Select Case DialogResult
                Case Windows.Forms.DialogResult.Yes
                    ' EndEdit commits text still in the editor, so that it is part of the checks
                    ' and of the saved file.
                    If PLGridView.IsCurrentCellInEditMode = True Then
                        PLGridView.EndEdit()
                    End If
                    If m_sListPath.Substring(m_sListPath.Length - 4, 4).ToLower = ".tpp" Then
                        If CheckDupIDs(True) = False Then
                            If CheckValidVoteWeight(True) = False Then
                                ConvertToXml(PLGridView, m_sListPath)
                                m_ChangesSaved = True
                            Else : m_ChangesSaved = False
                            End If
                        Else : m_ChangesSaved = False
                        End If
                    Else : m_sListPath = m_sListPath & ".tpp"
                        If CheckDupIDs(True) = False Then
                            If CheckValidVoteWeight(True) = False Then
                                ConvertToXml(PLGridView, m_sListPath)
                                m_ChangesSaved = True
                            Else : m_ChangesSaved = False
                            End If
                        Else : m_ChangesSaved = False
                        End If
                    End If
                    If m_ChangesSaved = True Then
                        MsgBox(DISPLAYTEXT("InfoDlg-Saved"), MsgBoxStyle.OkOnly, DISPLAYTEXT("InfoDlg-PartInfo"))
                    Else
                        e.Cancel = True
                        Exit Sub
                    End If
                Case Else
                    Exit Sub
            End Select
        End If
    End Sub

    '/**
    'Checks for duplicate device ids and returns true if a duplicate
    'exists
    '// </summary>
    Private Function CheckDupIDs(ByRef Save As Boolean) As Boolean
        ' Returns True when two rows share a device ID, and False when the "fld-Device ID" column
        ' is absent. IDs are compared with spaces removed and in upper case, and blank IDs never
        ' count as duplicates. An exception inside the scan is swallowed, and the result found so
        ' far is returned. Save only controls whether the message box is shown.
        If Not PLGridView.Columns.Contains("fld-Device ID") Then
            Return False
        End If
        Dim bDupFound As Boolean
        Try
            m_DupIDsFound = False
            Dim Rows() As String
            ' Rows runs parallel to the grid rows, and each slot gets the normalised ID,
            ' "<index>Blank" for an empty ID, or "Dup-<first>-<this>" for a repeat, so later rows
            ' match only the first occurrence. For example, with IDs "a 1", "A1", "", "a1": slot 0
            ' gets "A1"; row 1 matches slot 0, both rows turn yellow and slot 1 becomes "Dup-0-1";
            ' row 2 becomes "2Blank"; and row 3 matches slot 0 again.
            ReDim Rows(PLGridView.Rows.Count - 1)
            Dim DevID As String
            Dim i As Integer
            For i = 0 To (PLGridView.Rows.Count - 1)
                DevID = CType(PLGridView.Item("fld-Device ID", i).Value, String)
                ' Spaces are stripped before the comparison, so "AB 12" and "AB12" count as the
                ' same ID.
                If DevID IsNot Nothing Then DevID = DevID.Replace(" ", "")
                If DevID IsNot Nothing Then
                    If Array.IndexOf(Rows, DevID.ToUpper) = -1 Then
                        ' A unique ID gets NormalStyle back, which clears any yellow left by an
                        ' earlier check.
                        PLGridView.Rows.Item(i).Cells("fld-Device ID").Style = Me.NormalStyle
                        If DevID Is Nothing Or DevID = "" Then
                            Rows(i) = CStr(i) & "Blank"
                        Else
                            Rows(i) = DevID.ToUpper
                        End If
                    Else
                        If DevID = "" Or DevID Is Nothing Then
                            PLGridView.Rows.Item(i).Cells("fld-Device ID").Style = Me.NormalStyle
                            Rows(i) = CStr(i) & "Blank"
                        Else
                            PLGridView.Rows.Item(i).Cells("fld-Device ID").Style = Me.DuplicateStyle
                            PLGridView.Rows.Item(Array.IndexOf(Rows, DevID.ToUpper)).Cells("fld-Device ID").Style = Me.DuplicateStyle
                            Rows(i) = "Dup" & "-" & Array.IndexOf(Rows, DevID.ToUpper) & "-" & i
                            bDupFound = True
                            m_DupIDsFound = True
                        End If
                    End If
                Else
                    ' A cell with no value gets NormalStyle and leaves its slot as Nothing.
                    PLGridView.Rows.Item(i).Cells("fld-Device ID").Style = Me.NormalStyle
                End If
            Next
            'Force the screen to update
            PLGridView.Update()
            ' The message is shown only for a save attempt; edits recheck silently.
            If Save = True Then
                If bDupFound = True Then
                    MessageBox.Show(CType(DISPLAYTEXT("InfoDlg-DupsFound1") & ControlChars.CrLf & ControlChars.CrLf & DISPLAYTEXT("InfoDlg-DupsFound2"), String), CType(DISPLAYTEXT("InfoDlg-PartInfo"), String), MessageBoxButtons.OK)
                End If
            End If
        Catch ex As Exception
        End Try
        Return bDupFound
    End Function

    '/**
    'Checks for integers between 1 and 9999 for the Voting Weight field
    '// </summary>
    Private Function CheckValidVoteWeight(ByRef Save As Boolean) As Boolean
        ' Returns True when any voting weight is invalid, and False when the "fld-Voting Weight"
        ' column is absent. After spaces are removed, an empty cell is valid, a numeric value must
        ' convert to an Integer from 1 to 9999, and any other text is invalid: "250" passes, while
        ' "0", "12 000" and "abc" fail. Invalid cells get DuplicateStyle, and m_InvalidWeight is
        ' set, which makes CellValueChanged recheck on later edits.
        Dim bInvalid As Boolean = False
        If (PLGridView.Columns.Contains("fld-Voting Weight")) = False Then
            Return False
        Else
            m_InvalidWeight = False
            Dim i As Integer
            Dim VoteWeight As String
            For i = 0 To (PLGridView.Rows.Count - 1)
                VoteWeight = CType(PLGridView("fld-Voting Weight", i).Value, String)
                If VoteWeight IsNot Nothing Then VoteWeight = VoteWeight.Replace(" ", "")
                If IsNumeric(VoteWeight) = True Then
                    ' CType rounds a fractional string to an Integer before the range test, so
                    ' "0.4" becomes 0 and fails while "1.6" becomes 2 and passes. A value beyond
                    ' the Integer range throws an OverflowException.
                    If (CType(VoteWeight, Integer) > 0 AndAlso CType(VoteWeight, Integer) < 10000) = True Then
                        PLGridView.Rows.Item(i).Cells.Item("fld-Voting Weight").Style = Me.NormalStyle
                    Else
                        PLGridView.Rows.Item(i).Cells.Item("fld-Voting Weight").Style = Me.DuplicateStyle
                        m_InvalidWeight = True
                        bInvalid = True
                    End If
                ElseIf VoteWeight <> "" And VoteWeight IsNot Nothing Then
                    PLGridView.Rows.Item(i).Cells.Item("fld-Voting Weight").Style = Me.DuplicateStyle
                    m_InvalidWeight = True
                    bInvalid = True
                Else
                    PLGridView.Rows.Item(i).Cells.Item("fld-Voting Weight").Style = Me.NormalStyle
                End If
            Next
            'Force the screen to update
            PLGridView.Update()
            If Save = True Then
                If bInvalid = True Then
                    MessageBox.Show(CType(DISPLAYTEXT("InfoDlg-InvalWeight1") & ControlChars.CrLf & ControlChars.CrLf & DISPLAYTEXT("InfoDlg-InvalWeight2"), String), CType(DISPLAYTEXT("InfoDlg-PartInfo"), String), MessageBoxButtons.OK)
                End If
            End If
            Return bInvalid
        End If
    End Function

    ''' <summary>
    ''' Sets lblTips as the pointer enters a cell or header, and does nothing while no list is open.
    ''' The corner shows the select-all tip, and cells in columns 0 and 1 show the location and
    ''' device-number tips. Row 0 of a value column shows the group tip, the headers of columns 0
    ''' and 1 leave the label unchanged, and other spots blank it.
    ''' </summary>
    Private Sub PLGridView_MouseHoverCell(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PLGridView.CellMouseEnter
        Dim i As Integer = e.ColumnIndex
        Dim ii As Integer = e.RowIndex
        If m_sListPath = "" Then
            Exit Sub
        End If
        Select Case i
            Case -1
                If ii = -1 Then
                    lblTips.Text = CType(DISPLAYTEXT("InfoDlg-TTipSelAll"), String)

                Else
                    lblTips.Text = ""
                End If
            Case 0
                If ii >= 0 Then
                    lblTips.Text = CType(DISPLAYTEXT("InfoDlg-TTipLocation1") & ControlChars.CrLf & DISPLAYTEXT("InfoDlg-TTipLocation2"), String)

                End If
            Case 1
                If ii >= 0 Then
                    lblTips.Text = CType(DISPLAYTEXT("InfoDlg-TTipDevNum1") & ControlChars.CrLf & DISPLAYTEXT("InfoDlg-TTipDevNum2"), String)

                End If
            Case Is > 1
                If ii = 0 Then
                    lblTips.Text = CType(DISPLAYTEXT("InfoDlg-TTipGroups"), String)
                Else
                    lblTips.Text = ""
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The save-and-close tip shows while the pointer rests on Done.
    ''' </summary>
    Private Sub btnDone_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.MouseHover
        lblTips.Text = CType(DISPLAYTEXT("InfoDlg-TTipSaveClose"), String)

    End Sub

    ''' <summary>
    ''' On leaving Done, the label returns to the open-list prompt while no list is open, and is
    ''' blanked otherwise.
    ''' </summary>
    Private Sub _MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.MouseLeave
        If m_sListPath = "" Then
            lblTips.Text = CType(DISPLAYTEXT("InfoDlg-TTipOpenList"), String)
        Else
            lblTips.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Stop runs first, so the load happens on the first tick only. With a path, the list is loaded
    ''' and the title gets the text after the last backslash, so "folder\club.tpp" gives "club.tpp".
    ''' With no path the open dialog is shown, and cancelling it there closes the form.
    ''' </summary>
    Private Sub tmrOpen_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrOpen.Tick
        tmrOpen.Stop()

        If m_sListPath <> "" Then
            LoadPartList(m_sListPath)
            Dim sPath As String() = Strings.Split(m_sListPath, "\")
            Me.Text = CType(DISPLAYTEXT("InfoDlg-PartInfo") & " - " & sPath(sPath.Length - 1), String)
            ReDim sPath(0)
        Else
            mnuOpen_Click(mnuOpen, New System.EventArgs)
        End If

    End Sub

    '/**
    'used to deselect all cells
    '// </summary>
    Private Sub DeselectAllCells(ByRef Grid As DataGridView)
        ' Unselects the cells in the grid's SelectedCells; AddFieldOrGrp calls it before it
        ' selects the first cell of the insert column.
        Dim oCell As DataGridViewCell
        For Each oCell In Grid.SelectedCells
            oCell.Selected = False
        Next
    End Sub

#End Region

#Region "Context menu and menu button Actions"

    ''' <summary>
    ''' Runs after the mouse-down handler. When column 0 or 1 is selected together with column 2,
    ''' every value column is unselected, so fixed and value columns do not stay selected together.
    ''' The cached counts are then refreshed, and the right-click menu items are enabled to match.
    ''' </summary>
    Private Sub PLGridView_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PLGridView.CellMouseUp
        Dim i As Integer
        If PLGridView.Columns.Item(0).Selected OrElse PLGridView.Columns.Item(1).Selected Then
            If PLGridView.Columns.Count > 2 AndAlso PLGridView.Columns.Item(2).Selected Then
                For i = 2 To PLGridView.Columns.Count - 1
                    If PLGridView.Columns(i).Selected Then
                        PLGridView.Columns(i).Selected = False
                    End If

                Next
            End If

        End If
        UpdateCounts()

        If e.Button = Windows.Forms.MouseButtons.Right Then
            If PLGridView.ContextMenuStrip IsNot Nothing Then
                Select Case PLGridView.ContextMenuStrip.Name.ToString
                    ' enable cut paste if value cell is selected
                    Case "ContextMenuStrip1"
                        ' Cut, copy and paste are enabled on the cell menu only when no whole row
                        ' is selected, the click was not in column 0 or 1, and no selected cell
                        ' lies in those columns. Otherwise cut and paste are disabled, and copy is
                        ' left as it was.
                        If Not m_iSelRowCnt > 0 AndAlso Not e.ColumnIndex = 1 AndAlso Not e.ColumnIndex = 0 Then
                            If Not CellInLocationOrDeviceNumberFieldIsSelected() Then
                                ctxtCopy.Enabled = True
                                ctxtPaste.Enabled = True
                                ctxtCut.Enabled = True
                            Else
                                ctxtPaste.Enabled = False
                                ctxtCut.Enabled = False
                            End If
                        Else
                            ctxtPaste.Enabled = False
                            ctxtCut.Enabled = False
                        End If
                    ' On the column menu, a selected fixed column leaves only set-to-auto, freeze,
                    ' add field or group, and copy-column enabled. Otherwise every item but
                    ' set-to-auto is enabled, with rename disabled when more than one column is
                    ' selected.
                    Case "ColumnCtxtMenu"
                        i = 0
                        If PLGridView.Columns.Item(0).Selected OrElse PLGridView.Columns.Item(1).Selected Then
                            Do While i <> Me.ColumnCtxtMenu.Items.Count
                                Select Case Me.ColumnCtxtMenu.Items(i).Name
                                    Case "ctxtSetToAuto", "ctxtFreezeCol", "ctxtAddFieldOrGrp", "CopyctxtToolStripMenuItem"

                                        Me.ColumnCtxtMenu.Items.Item(i).Enabled = True
                                    Case Else
                                        Me.ColumnCtxtMenu.Items.Item(i).Enabled = False
                                End Select
                                i += 1
                            Loop
                        Else
                            Do While i <> Me.ColumnCtxtMenu.Items.Count
                                'disable set to auto if location or device id is selected
                                If Me.ColumnCtxtMenu.Items(i).Name = "ctxtSetToAuto" Then
                                    Me.ColumnCtxtMenu.Items.Item(i).Enabled = False
                                ElseIf m_iSelColCnt > 1 AndAlso Me.ColumnCtxtMenu.Items(i).Name = "ctxtRenameField" Then
                                    Me.ColumnCtxtMenu.Items.Item(i).Enabled = False
                                Else
                                    Me.ColumnCtxtMenu.Items.Item(i).Enabled = True
                                End If
                                i += 1
                            Loop
                        End If
                End Select
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            ' A left click on a fixed-column cell drops any column-level selection of columns 0
            ' and 1.
            If e.ColumnIndex = 0 OrElse e.ColumnIndex = 1 Then
                PLGridView.Columns(0).Selected = False
                PLGridView.Columns(1).Selected = False

            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing the grid-level menu after either menu closes means the next right click picks its
    ''' menu afresh in the mouse-down handler, and cells fall back to their row's ContextMenuStrip1.
    ''' </summary>
    Private Sub ColumnCtxtMenu_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles ColumnCtxtMenu.Closed, ContextMenuStrip1.Closed
        If Not PLGridView.ContextMenuStrip Is Nothing Then
            PLGridView.ContextMenuStrip = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Writes the literal text "Auto" into every selected cell, and only when column 0 or 1 is
    ''' selected as a column. ReadOnly stops only user edits, so these writes reach the read-only
    ''' fixed columns.
    ''' </summary>
    Private Sub mnuSetToAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtSetToAuto.Click
        If PLGridView.Columns.Item(0).Selected OrElse PLGridView.Columns.Item(1).Selected Then
            Dim i As Integer
            For i = 0 To PLGridView.SelectedCells.Count - 1
                PLGridView.SelectedCells(i).Value = "Auto"
            Next
        End If
    End Sub

    ''' <summary>
    ''' Toggles freezing by comparing the clicked item's text with the freeze and unfreeze captions,
    ''' and swaps both items' captions together so either menu sees the same state. Freezing acts on
    ''' m_iCol, the last clicked column, and DataGridView also freezes every column to its left.
    ''' Unfreezing clears Frozen from column 0 through m_iFrozenCol and sets it to -1.
    ''' </summary>
    Private Sub Freeze_Column(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFreeze.Click, ctxtFreezeCol.Click
        Dim i As Integer
        Dim iFrozenCol As Integer = m_iCol
        If sender.text = DISPLAYTEXT("InfoDlg-FreezeCol") Then
            If PLGridView.Columns.Item(iFrozenCol).Frozen = False Then
                mnuFreeze.Text = CType(DISPLAYTEXT("InfoDlg-UnFreezeCol"), String)
                ctxtFreezeCol.Text = CType(DISPLAYTEXT("InfoDlg-UnFreezeCol"), String)
                PLGridView.Columns.Item(iFrozenCol).Frozen = True
                m_iFrozenCol = iFrozenCol
            End If
            PLGridView.Update()


        ElseIf sender.text = DISPLAYTEXT("InfoDlg-UnFreezeCol") Then
            ' With m_iFrozenCol at -1 after an unfreeze, a second unfreeze does nothing.
            If m_iFrozenCol >= 0 Then
                For i = 0 To m_iFrozenCol
                    PLGridView.Columns.Item(i).Frozen = False
                Next
                PLGridView.Columns.Item(m_iFrozenCol).Frozen = False
                mnuFreeze.Text = CType(DISPLAYTEXT("InfoDlg-FreezeCol"), String)
                ctxtFreezeCol.Text = CType(DISPLAYTEXT("InfoDlg-FreezeCol"), String)
                PLGridView.Update()
                m_iFrozenCol = -1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Exit and Cancel close without saving first, and the Closing handler still offers to save
    ''' unsaved changes.
    ''' </summary>
    Private Sub mnuReturn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReturn.Click, btnCancel.Click
        m_oHeadersHash.Clear()
        MyBase.Close()

    End Sub

    ''' <summary>
    ''' Opens a .tpp file, starting in the settings' PARTPATH folder. A chosen file replaces the
    ''' current list, with per-list state cleared and the title set to the file name. If the dialog
    ''' is cancelled while no list is open, the form closes; this is the route taken when the form
    ''' opens without a list.
    ''' </summary>
    Private Sub mnuOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        Dim ofdOpen As New OpenFileDialog
        ofdOpen.InitialDirectory = PListData.m_oSettings.PARTPATH
        ofdOpen.Filter = CType(DISPLAYTEXT("InfoDlg-OpenDlgFilter1") & " (*.tpp)|*.tpp|" & DISPLAYTEXT("InfoDlg-OpenDlgFilter2") & " (*.*)|*.*", String)
        ofdOpen.FilterIndex = 1
        ofdOpen.RestoreDirectory = True
        ofdOpen.CheckFileExists = True

        If ofdOpen.ShowDialog = DialogResult.OK Then
            ' Unsaved changes are offered for saving first, as on closing; a failed save keeps the
            ' open list.
            Dim eSave As New System.ComponentModel.CancelEventArgs
            TPPartInfoDialog_Closing(Me, eSave)
            If eSave.Cancel Then Exit Sub
            ' Position and count state is reset only when a file is chosen; a cancel keeps the
            ' open list as it is.
            ClearVars()
            m_sListPath = ofdOpen.FileName
            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
            LoadPartList(ofdOpen.FileName)
            Dim sPath As String() = Strings.Split(ofdOpen.FileName, "\")
            Me.Text = CType(DISPLAYTEXT("InfoDlg-PartInfo") & " - " & sPath(sPath.Length - 1), String)
        ElseIf m_sListPath = "" Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Saves in place with the same extension rule and checks as Done, but keeps the dialog open
    ''' and confirms success with a message.
    ''' </summary>
    Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        If PLGridView.IsCurrentCellInEditMode = True Then
            PLGridView.EndEdit()
        End If
        If m_sListPath.Substring(m_sListPath.Length - 4, 4).ToLower = ".tpp" Then
            If CheckDupIDs(True) = False Then
                If CheckValidVoteWeight(True) = False Then
                    ConvertToXml(PLGridView, m_sListPath)
                    m_ChangesSaved = True
                Else : m_ChangesSaved = False
                End If
            Else : m_ChangesSaved = False
            End If
        Else : m_sListPath = m_sListPath & ".tpp"
            If CheckDupIDs(True) = False Then
                If CheckValidVoteWeight(True) = False Then
                    ConvertToXml(PLGridView, m_sListPath)
                    m_ChangesSaved = True
                Else : m_ChangesSaved = False
                End If
            Else : m_ChangesSaved = False
            End If
        End If
        If m_ChangesSaved = True Then
            MsgBox(DISPLAYTEXT("InfoDlg-Saved"), MsgBoxStyle.OkOnly, DISPLAYTEXT("InfoDlg-PartInfo"))
        End If

    End Sub

    ''' <summary>
    ''' The checks run before the file dialog opens. OrElse stops after a duplicate-ID failure, so
    ''' only that message shows and the weights go unchecked. The chosen name is used as given,
    ''' without ".tpp" appended, and becomes the current list path and title.
    ''' </summary>
    Private Sub mnuSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click

        Dim saveFileDialog1 As New Windows.Forms.SaveFileDialog
        Dim sPath As String()

        If PLGridView.IsCurrentCellInEditMode = True Then
            PLGridView.EndEdit()
        End If

        If (CheckDupIDs(True)) OrElse CheckValidVoteWeight(True) Then
            saveFileDialog1 = Nothing
            Return
        End If

        saveFileDialog1.InitialDirectory = PListData.m_oSettings.PARTPATH
        saveFileDialog1.Filter = CType(DISPLAYTEXT("InfoDlg-OpenDlgFilter1") & " (*.tpp)|*.tpp|" & DISPLAYTEXT("InfoDlg-OpenDlgFilter2") & " (*.*)|*.*", String)
        saveFileDialog1.FilterIndex = 1
        saveFileDialog1.RestoreDirectory = True
        saveFileDialog1.OverwritePrompt = True

        ' Cancelling the file dialog leaves the path, title and saved flag as they were.
        If saveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            m_sListPath = saveFileDialog1.FileName
            sPath = Strings.Split(saveFileDialog1.FileName, "\")
            Me.Text = CType(DISPLAYTEXT("InfoDlg-PartInfo") & " - " & sPath(sPath.Length - 1), String)

            If m_sListPath.Substring(m_sListPath.Length - 4, 4) = ".tpp" Then
                DataMethods.ConvertToXml(PLGridView, m_sListPath)
            Else
                DataMethods.ConvertToXml(PLGridView, m_sListPath)
            End If
            m_ChangesSaved = True
        End If

    End Sub

    ''' <summary>
    ''' While a cell is being edited, cut acts on the text in its editor and the method ends there.
    ''' If the editor is not a text box, the cast fails and the grid-level cut runs instead. A
    ''' grid-level cut copies the selected cells to the clipboard and then clears those from column
    ''' 2 on, so location and device-number values are copied but kept.
    ''' </summary>
    Private Sub mnuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCut.Click, ctxtCut.Click
        If PLGridView.EditingControl IsNot Nothing Then
            Try
                Dim dgvTextBoxEditingControl As DataGridViewTextBoxEditingControl
                dgvTextBoxEditingControl = PLGridView.EditingControl
                dgvTextBoxEditingControl.Cut()
            Catch ex As Exception
                GoTo skip_value_cell
            End Try
            Exit Sub
        End If
skip_value_cell:
        ' GetClipboardContent gives Nothing when no cells are selected, and True keeps the data on
        ' the clipboard after the application exits.
        If PLGridView.GetClipboardContent IsNot Nothing Then
            Clipboard.SetDataObject(PLGridView.GetClipboardContent, True)
        End If
        ' clear the selected cells if cut is successful
        Dim i As Integer
        For i = 0 To PLGridView.SelectedCells.Count - 1
            If PLGridView.SelectedCells(i).ColumnIndex > 1 Then
                PLGridView(PLGridView.SelectedCells(i).ColumnIndex, PLGridView.SelectedCells(i).RowIndex).Value = Nothing
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copy follows the same editor-first rule as cut and never changes cell values.
    ''' </summary>
    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click, ctxtCopy.Click
        If PLGridView.EditingControl IsNot Nothing Then
            ' If cell is in ediitng mode (for loc #, device #, value items)
            ' we don't select the cell nor change the selectionmode of the grid
            ' if EditingControl IsNot Nothing and fncn call fails
            ' then the clipboard content is empty
            'Else it means it isnt a value cell
            Try
                Dim dgvTextBoxEditingControl As DataGridViewTextBoxEditingControl
                dgvTextBoxEditingControl = PLGridView.EditingControl
                dgvTextBoxEditingControl.Copy()
            Catch ex As Exception
                GoTo skip_value_cell
            End Try
            Exit Sub
        End If

skip_value_cell:


        If PLGridView.GetClipboardContent IsNot Nothing Then
            Clipboard.SetDataObject(PLGridView.GetClipboardContent, True)
        End If
    End Sub

    ''' <summary>
    ''' Pastes clipboard text into the grid. With everything selected it does nothing, and while a
    ''' cell is being edited the text goes into its editor. A single line without tabs is written
    ''' into every selected cell. Otherwise lines fill rows and tab-separated fields fill columns,
    ''' starting from the computed row.
    ''' </summary>
    Private Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click, ctxtPaste.Click
        Dim dataInClipboard As String
        Dim stringRows() As String
        Dim stringChars() As String
        Dim r As Integer
        Dim c As Integer
        Dim iStartCol As Integer
        Dim iStartRow As Integer
        Dim oDataSet As IDataObject = Clipboard.GetDataObject()

        ' m_bAllSelected comes from the last UpdateCounts call, and it is also True on an empty
        ' grid.
        If m_bAllSelected = True Then
            Exit Sub
        End If

        If PLGridView.EditingControl IsNot Nothing Then
            ' again we dont select the cell or change the gridSelectionMode if EditingControl Is Not Nothing
            ' if the evaluation is true and the fncn below fails, the clipboard content is empty
            ' we will assume its a location, device id or value cell due to the return value on
            ' cut,copy and past fncn for these type of cells
            Try
                Dim dgvTextBoxEditingControl As DataGridViewTextBoxEditingControl
                dgvTextBoxEditingControl = PLGridView.EditingControl
                dgvTextBoxEditingControl.Paste()
            Catch ex As Exception
                GoTo skip_value_cell
            End Try
            Exit Sub
        End If
skip_value_cell:
        ' With no selection there is nowhere to paste, so the user is told and nothing changes.
        If PLGridView.SelectedCells.Count < 1 Then
            MsgBox(DISPLAYTEXT("InfoDlg-NoCellsSelectedMsg"), MsgBoxStyle.Information, DISPLAYTEXT("InfoDlg-NoCellsSelectedMsgTitle"))
            Exit Sub
        End If
        ' Only text is pasted; other clipboard formats leave the grid unchanged.
        If (oDataSet.GetDataPresent(System.Type.GetType("System.String"))) Then
            'get the string from the clipboard
            dataInClipboard = CType(oDataSet.GetData(System.Type.GetType("System.String")), String)
        Else
            Exit Sub
        End If

        'Split the string by row
        stringRows = Strings.Split(dataInClipboard, Chr(13) & Chr(10))

        ' With several cells selected, the start is the top-most selected row and, within it, the
        ' leftmost column. With one cell it is the last clicked position, or row 0 when a header
        ' was clicked.
        If PLGridView.SelectedCells.Count > 1 Then
            iStartRow = PLGridView.SelectedCells(0).RowIndex
            iStartCol = PLGridView.SelectedCells(0).ColumnIndex
            For r = 1 To PLGridView.SelectedCells.Count - 1
                If iStartRow > PLGridView.SelectedCells(r).RowIndex Then
                    iStartRow = PLGridView.SelectedCells(r).RowIndex
                    iStartCol = PLGridView.SelectedCells(r).ColumnIndex
                ElseIf iStartRow = PLGridView.SelectedCells(r).RowIndex AndAlso iStartCol > PLGridView.SelectedCells(r).ColumnIndex Then
                    iStartCol = PLGridView.SelectedCells(r).ColumnIndex
                End If
            Next
        Else
            If m_iRow < 0 Then
                iStartRow = 0
            Else
                iStartRow = m_iRow
            End If
            iStartCol = m_iCol
        End If
        'For single cell or just a string, just copy it into selected cells

        If stringRows.Length > PLGridView.Rows.Count Then
            ' A block with more lines than the grid has rows starts at row 0; for example, 12
            ' lines pasted into a 10-row grid start at the top. Lines past the last row are
            ' dropped, since no rows are added.
            iStartRow = 0
        End If

        If stringRows IsNot Nothing Then
            ' Splitting on CRLF gives one element for text with no line break. "Smith" fills every
            ' selected cell, while "Smith" followed by CRLF splits into two elements and takes the
            ' block path.
            If stringRows.Length <= 1 AndAlso (Not stringRows(0).Contains(Chr(9)) AndAlso Not stringRows(0).Contains(Chr(13) & Chr(10))) Then
                For c = 0 To PLGridView.SelectedCells.Count - 1
                    PLGridView.SelectedCells(c).Value = stringRows(0)
                Next
            Else
                'Now cycle through the collection which will start at the selected cell and add the copied range
                'into the collection
                For r = 0 To stringRows.Length - 1
                    ' In the block path each line restarts at m_iCol, or at column 2 when m_iCol
                    ' is a fixed column or the line has as many fields as the grid has columns.
                    ' For example, with m_iCol 3, start row 4 and the text "a<TAB>b<CRLF>c<TAB>d",
                    ' a and b go into row 4 at columns 3 and 4, and c and d go into row 5.
                    If iStartRow <= PLGridView.Rows.Count - 1 Then
                        If m_iCol <= 1 Then
                            iStartCol = 2
                        Else
                            iStartCol = m_iCol
                        End If
                        stringChars = Strings.Split(CType(stringRows(r), String), Chr(9))
                        If stringChars.Length >= PLGridView.Columns.Count Then
                            iStartCol = 2
                        End If

                        ' Fields beyond the last column, and fields that land on read-only cells,
                        ' are skipped, but the column still advances.
                        For c = 0 To stringChars.Length - 1
                            'Only paste into cells that are not read only
                            If iStartCol <= PLGridView.Columns.Count - 1 AndAlso PLGridView(iStartCol, iStartRow).ReadOnly = False Then
                                ' Checkbox cells take the field through CBool, and text that does
                                ' not convert leaves the cell unchanged.
                                If PLGridView(iStartCol, iStartRow).ValueType.Name = "Boolean" Then
                                    Try
                                        PLGridView(iStartCol, iStartRow).Value = CBool(stringChars(CInt(c)))
                                    Catch ex As Exception
                                        'Skip over as some vars can not be converted
                                    End Try

                                Else
                                    PLGridView(iStartCol, iStartRow).Value = stringChars(CInt(c))
                                End If
                            End If
                            iStartCol += 1
                        Next
                    End If

                    iStartRow += 1
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs Text2TPP on the grid. When PListData.m_sText is then set, the selection is reduced to
    ''' column 2 of row 0 and m_iRow and m_iCol are set to match, so the single-cell route of
    ''' mnuPaste_Click starts there. Afterwards m_sText is reset to Nothing.
    ''' </summary>
    Private Sub mnuGetDelText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGetDelText.Click
        Dim icnt As Integer
        Text2TPP(PLGridView)
        If PListData.m_sText = Nothing Then
        Else
            'Goto the max cell point
            ' ClearSelection, as Mono's grid shrinks SelectedCells by more than one cell a step.
            If PLGridView.SelectedCells.Count > 0 Then PLGridView.ClearSelection()
            PLGridView(2, 0).Selected = True
            m_iRow = 0 : m_iCol = 2
            mnuPaste_Click(sender, New System.EventArgs)
            PListData.m_sText = Nothing
        End If
    End Sub

    Private Sub mnuSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectAll.Click
        PLGridView.SelectAll()
    End Sub

    ''' <summary>
    ''' While a cell is being edited, clear deletes the selected text in its editor, or the one
    ''' character after the caret when nothing is selected. Otherwise it empties the selected cells
    ''' from column 2 on with layout suspended, leaving location and device-number values as they
    ''' are.
    ''' </summary>
    Private Sub ClearSelection(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClear.Click, ctxtClear.Click
        If PLGridView.EditingControl IsNot Nothing Then
            Try
                Dim dgvTextBoxEditingControl As DataGridViewTextBoxEditingControl
                dgvTextBoxEditingControl = DirectCast(PLGridView.EditingControl, DataGridViewTextBoxEditingControl)
                If dgvTextBoxEditingControl.SelectedText = "" Then
                    dgvTextBoxEditingControl.SelectionLength = 1
                End If
                dgvTextBoxEditingControl.SelectedText = ""
            Catch ex As Exception
                GoTo skip_value_cell
            End Try
            Exit Sub
        End If
skip_value_cell:
        PLGridView.SuspendLayout()
        Dim i As Integer
        For i = 0 To PLGridView.SelectedCells.Count - 1
            If PLGridView.SelectedCells(i).ColumnIndex > 1 Then
                PLGridView.SelectedCells(i).Value = Nothing
            End If
        Next
        PLGridView.ResumeLayout()


    End Sub

    ''' <summary>
    ''' Adds one participant row. When row 0's device number is not the translated Auto text, the
    ''' user names a location, which is upper-cased. A known location gets a row inserted after its
    ''' last row, numbered one past the row above it, and a new location gets a row appended with
    ''' number 1. When row 0 holds Auto, a row is appended that copies the previous row's location
    ''' and device number.
    ''' </summary>
    Private Sub ctxtAddRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddRow.Click, ctxtAddRow.Click
        Dim irow As Integer
        Dim sLoc As String
        If PLGridView(1, 0).Value <> Language.DISPLAYTEXT("plwiz-Auto") Then
            If PLGridView.SelectedRows.Count > 0 Then
                ' The location prompt defaults to the location of the last entry in SelectedRows.
                sLoc = InputBox(CType(Language.DISPLAYTEXT("InfoDlg-InputLocMsg"), String), CType(Language.DISPLAYTEXT("InfoDlg-InputLocTitle"), String), PLGridView.SelectedRows(PLGridView.SelectedRows.Count - 1).Cells(0).Value.ToString, -1, -1).ToUpper
            Else
                sLoc = InputBox(CType(Language.DISPLAYTEXT("InfoDlg-InputLocMsg"), String), CType(Language.DISPLAYTEXT("InfoDlg-InputLocTitle"), String), "", -1, -1).ToUpper
            End If
            ' InputBox returns "" on cancel, so both cancel and an all-space entry add nothing.
            If sLoc.Replace(" ", "") = "" Then
                Exit Sub
            ElseIf m_LastRowOfLocHash.Contains(sLoc) Then
                'Insert the new row after the last row of that location
                'and shift the last rows of the following locations
                PLGridView.Rows.Insert(CInt(m_LastRowOfLocHash(sLoc) + 1))
                ' Inserting shifts every later row down by one, so each location whose last row
                ' lies after this one moves up by one index. For example, with {A: 2, B: 5} and a
                ' new row for A, the row goes in at 3, B becomes 6 and A becomes 3. The keys are
                ' copied to a list first, since the loop writes to the table. Hashtable keys
                ' compare case-sensitively, so the upper-cased entry matches only locations stored
                ' in upper case.
                If m_LastRowOfLocHash.Count > 1 Then
                    Dim sList As New List(Of String)
                    Dim iv As Object
                    For Each iv In m_LastRowOfLocHash.Keys
                        sList.Add(iv.ToString)
                    Next
                    For irow = 0 To sList.Count - 1
                        If m_LastRowOfLocHash.Item(sList(irow)) > m_LastRowOfLocHash.Item(sLoc) Then
                            m_LastRowOfLocHash.Item(sList(irow)) += 1
                        End If
                    Next
                End If
                m_LastRowOfLocHash.Item(sLoc) += 1
                If m_iRow >= 0 Then
                    PLGridView.Rows.Item(m_iRow).Selected = False
                End If
                PLGridView.Rows.Item(CInt(m_LastRowOfLocHash.Item(sLoc))).Selected = True

                irow = PLGridView.Rows.Count - 1
                PLGridView.Item(0, CInt(m_LastRowOfLocHash(sLoc))).Value = sLoc
                ' The new device number is the previous row's plus one; the + works on the cell
                ' value late-bound, so "3" gives 4.
                PLGridView.Item(1, CInt(m_LastRowOfLocHash.Item(sLoc))).Value = PLGridView.Item(1, CInt(m_LastRowOfLocHash.Item(sLoc) - 1)).Value + 1
            ElseIf Not m_LastRowOfLocHash.Contains(sLoc) Then
                ' A location not in the table gets a row at the end with device number 1, and
                ' becomes the table's last-row entry.
                PLGridView.Rows.Add()
                irow = PLGridView.Rows.Count - 1
                PLGridView.Item(0, irow).Value = sLoc
                If Not m_LastRowOfLocHash.Contains(sLoc) Then
                    'If no location exists of that name then start from number 1
                    PLGridView.Item(1, irow).Value = 1
                Else
                    PLGridView.Item(1, irow).Value = PLGridView.Item(1, irow - 1).Value + 1

                End If
                m_LastRowOfLocHash.Item(sLoc) = irow

            End If
            'If the first location in that list is Auto
        Else
            ' This branch reads row irow - 1, so it needs an earlier row to copy from.
            PLGridView.Rows.Add()
            irow = PLGridView.Rows.Count - 1

            PLGridView.Item(1, irow).Value = CStr(PLGridView.Item(1, irow - 1).Value)
            PLGridView.Item(0, irow).Value = PLGridView.Item(0, irow - 1).Value


        End If
        ' The new row is numbered in its header, and the cached counts include it.
        UpdateRowCount()
        UpdateCounts()

    End Sub

    ''' <summary>
    ''' Adds fields or groups named in frmAddFieldGroup, which receives m_oHeadersHash to know the
    ''' names already in use; the sender's name picks the field or group form. Field columns go in
    ''' at m_iCol, raised to at least 2 so they land after the fixed columns, while group columns
    ''' are appended at the end. Afterwards the first cell of column i is selected and the counts
    ''' are refreshed.
    ''' </summary>
    Private Sub AddFieldOrGrp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddField.Click, mnuAddGrp.Click, ctxtAddField.Click, ctxtAddGrp.Click
        Dim i As Integer
        i = m_iCol
        If i < 2 Then
            i = 2
        End If
        If sender.name.contains("Field") Then
            Dim AddField As New frmAddFieldGroup(m_oHeadersHash, "field")
            AddField.ShowDialog()
            Dim ReturnFields As Hashtable = AddField.ReturnNewHeaders
            If ReturnFields IsNot Nothing Then
                If ReturnFields.Keys.Count > 0 Then
                    Dim vFieldKey As Object
                    Dim col As System.Windows.Forms.DataGridViewTextBoxColumn
                    ' Each key is inserted at the same index i, which pushes earlier new columns
                    ' to the right. Hashtable key order is unspecified, so the order of several
                    ' new fields is too.
                    For Each vFieldKey In ReturnFields.Keys
                        m_oHeadersHash.Add(vFieldKey.ToString, vFieldKey.ToString.ToUpper)
                        col = New DataGridViewTextBoxColumn
                        col.HeaderText = vFieldKey.ToString
                        col.Name = "fld-" & vFieldKey.ToString
                        col.SortMode = DataGridViewColumnSortMode.NotSortable
                        col.CellTemplate.Style = NormalStyle
                        col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                        ' When inserting at or left of the frozen column, column i is unfrozen,
                        ' the new column is inserted, and m_iFrozenCol moves one to the right.
                        ' That column is then refrozen, so the same original column stays the last
                        ' frozen one.
                        If i <= m_iFrozenCol Then
                            PLGridView.Columns.Item(i).Frozen = False
                            PLGridView.Columns.Insert(i, col)
                            m_iFrozenCol += 1
                            PLGridView.Columns.Item(m_iFrozenCol).Frozen = True
                        Else
                            PLGridView.Columns.Insert(i, col)
                        End If
                    Next
                End If
            End If

        ElseIf sender.name.contains("Grp") Then
            'Get the current column and add a column next to it
            Dim AddField As New frmAddFieldGroup(m_oHeadersHash, "group")
            AddField.ShowDialog()
            Dim ReturnGroups As Hashtable = AddField.ReturnNewHeaders
            If ReturnGroups IsNot Nothing Then
                If ReturnGroups.Keys.Count > 0 Then
                    Dim vFieldKey As Object
                    Dim col As System.Windows.Forms.DataGridViewCheckBoxColumn
                    For Each vFieldKey In ReturnGroups.Keys
                        m_oHeadersHash.Add(vFieldKey.ToString, vFieldKey.ToString.ToUpper)
                        ' A group's value is its checked flag. A non-empty value that is True adds
                        ' the name to m_aCheckedGroups, just as the "checked" attribute does on
                        ' load.
                        If ReturnGroups.Item(vFieldKey).ToString <> "" Then
                            If ReturnGroups.Item(vFieldKey) Then
                                m_aCheckedGroups.Add(vFieldKey)
                            End If
                        End If

                        col = New DataGridViewCheckBoxColumn
                        col.HeaderText = vFieldKey.ToString
                        col.Name = "grp-" & vFieldKey.ToString
                        col.CellTemplate.Style = GroupStyle
                        col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                        PLGridView.Columns.Add(col)
                    Next
                End If
            End If
        End If
        DeselectAllCells(PLGridView)
        ' The bound check keeps the selection step from indexing a column that does not exist.
        If i < PLGridView.ColumnCount Then
            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
            PLGridView(i, 0).Selected = True
        End If
        UpdateCounts()

    End Sub

    ''' <summary>
    ''' These column-menu items act on the whole column of the first selected cell. The grid
    ''' switches to full-column mode, selecting row 0's cell selects its column, the matching cell
    ''' action runs on that selection, and cell mode is restored. The next three handlers follow the
    ''' same pattern for copy, paste and clear.
    ''' </summary>
    Private Sub CutctxtToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutctxtToolStripMenuItem.Click
        Dim iOuter As Integer = PLGridView.SelectedCells(0).ColumnIndex
        PLGridView.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
        PLGridView(iOuter, 0).Selected = True
        mnuCut_Click(sender, New System.EventArgs)
        PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
    End Sub

    Private Sub CopyctxtToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyctxtToolStripMenuItem.Click
        Dim iOuter As Integer = PLGridView.SelectedCells(0).ColumnIndex
        PLGridView.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
        PLGridView(iOuter, 0).Selected = True
        mnuCopy_Click(sender, New System.EventArgs)
        PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
    End Sub

    Private Sub PastectxtToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PastectxtToolStripMenuItem.Click
        Dim iOuter As Integer = PLGridView.SelectedCells(0).ColumnIndex
        PLGridView.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
        PLGridView(iOuter, 0).Selected = True
        mnuPaste_Click(sender, New System.EventArgs)
        PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
    End Sub

    Private Sub ClearAllContentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllContentToolStripMenuItem.Click
        Dim iOuter As Integer = PLGridView.SelectedCells(0).ColumnIndex
        PLGridView.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
        PLGridView(iOuter, 0).Selected = True
        ClearSelection(sender, e)
        PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
    End Sub

    ''' <summary>
    ''' The loop bound is read once, so the loop runs once per column selected at the start,
    ''' removing SelectedColumns(0) each time as the collection shrinks. Each header text is also
    ''' removed from m_oHeadersHash. Afterwards the grid returns to cell mode and, if a value column
    ''' remains, selects column 2 of row 0.
    ''' </summary>
    Private Sub RemoveFieldGroupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFieldGroupToolStripMenuItem.Click, mnuRemoveField.Click
        Dim i As Integer
        With PLGridView
            For i = 1 To .SelectedColumns.Count

                m_oHeadersHash.Remove(.SelectedColumns(0).HeaderText)
                .Columns.Remove(.SelectedColumns(0))

            Next
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            If .Columns.Count > 2 Then
                .Item(2, 0).Selected = True
            End If

        End With
    End Sub

    ''' <summary>
    ''' Renames exactly one selected column, and the column renamed is m_iCol, the last one clicked.
    ''' A name already in m_oHeadersHash is refused, and an empty reply does nothing. The table,
    ''' m_aCheckedGroups, the header text and the column name are all updated. The name keeps its
    ''' four-character prefix, so "grp-Team A" renamed to "Blue" becomes "grp-Blue", and "Blue"
    ''' replaces "Team A" among the checked groups.
    ''' </summary>
    Private Sub RenameColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtRenameField.Click, mnuRenameField.Click
        Dim iSelColumnCnt As Integer = PLGridView.SelectedColumns.Count
        If iSelColumnCnt = 0 OrElse iSelColumnCnt > 1 Then
            If iSelColumnCnt = 0 Then
                MsgBox(Language.DISPLAYTEXT("InfoDlg-RenameSelZeroColMsg"), MsgBoxStyle.Information, Language.DISPLAYTEXT("InfoDlg-RenameSelZeroColMsgTitle"))
            Else
                MsgBox(Language.DISPLAYTEXT("InfoDlg-RenameSelTooManyColMsg"), MsgBoxStyle.Information, Language.DISPLAYTEXT("InfoDlg-RenameSelTooManyColMsgTitle"))
            End If
            Exit Sub
        Else
            Dim i As Integer = m_iCol
            Dim sNewName As String
            sNewName = InputBox(CType(Language.DISPLAYTEXT("InfoDlg-InputField"), String), CType(Language.DISPLAYTEXT("InfoDlg-PartInfo"), String), PLGridView.Columns.Item(i).HeaderText, -1, -1)
            If m_oHeadersHash.Contains(sNewName) Then
                MsgBox(Language.DISPLAYTEXT("plwiz-MsgFieldExists2"), MsgBoxStyle.Exclamation, Language.DISPLAYTEXT("InfoDlg-PartInfo"))
                Exit Sub
            ElseIf sNewName <> "" Then
                m_oHeadersHash.Remove(PLGridView.Columns.Item(i).HeaderText)
                m_oHeadersHash.Add(sNewName, sNewName.ToUpper)
                ' The old name starts after the first dash, which belongs to the prefix, so any
                ' dashes inside the name are kept.
                Dim sTempString As String = PLGridView.Columns.Item(i).Name.Remove(0, PLGridView.Columns.Item(i).Name.IndexOf("-") + 1)
                If m_aCheckedGroups.Contains(sTempString) Then
                    m_aCheckedGroups.Remove(sTempString)
                    m_aCheckedGroups.Add(sNewName)
                End If
                PLGridView.Columns.Item(i).HeaderText = sNewName
                PLGridView.Columns.Item(i).Name = PLGridView.Columns.Item(i).Name.Substring(0, 4) & sNewName

            End If
        End If
        PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
    End Sub

    ''' <summary>
    ''' Runs when the menu bar activates and when either context menu shows or hides. Each branch
    ''' enables items from the counts cached by UpdateCounts and from which columns are selected, so
    ''' it depends on UpdateCounts having run since the last selection change.
    ''' </summary>
    Private Sub MenuConfigurations(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuStrip1.MenuActivate, ColumnCtxtMenu.VisibleChanged, ContextMenuStrip1.VisibleChanged
        Dim iCnt As Integer
        Dim sName As String = sender.Name.ToString
        Select Case sName
            Case "ContextMenuStrip1"
                ' Cut and paste are off when any whole row or everything is selected; otherwise
                ' copy, cut and paste are all enabled.
                If m_iSelRowCnt > 0 OrElse m_bAllSelected = True Then
                    ctxtPaste.Enabled = False
                    ctxtCut.Enabled = False
                Else
                    ctxtCopy.Enabled = True
                    ctxtPaste.Enabled = True
                    ctxtCut.Enabled = True
                End If
            Case "MenuStrip1"
                'If column headers are selected
                If m_iSelColCnt > 0 Then
                    If PLGridView.Columns.Item(0).Selected OrElse PLGridView.Columns.Item(1).Selected Then
                        mnuAddRow.Enabled = False
                        mnuCut.Enabled = False
                        mnuPaste.Enabled = False
                        mnuClear.Enabled = False
                        mnuRemoveField.Enabled = False
                        mnuRenameField.Enabled = False
                        mnuFreeze.Enabled = True
                        Exit Sub ' no cell values other than freeze enabled when group headers are selected
                    Else
                        mnuRemoveField.Enabled = True
                        If m_iSelColCnt = 1 Then
                            mnuRenameField.Enabled = True

                        Else
                            mnuRenameField.Enabled = False
                        End If
                    End If
                Else
                    mnuRemoveField.Enabled = False
                    mnuRenameField.Enabled = False
                End If

                ' With everything selected, cut and paste stay off and the remaining cell checks
                ' are skipped.
                If m_bAllSelected = True Then
                    mnuCut.Enabled = False
                    mnuPaste.Enabled = False
                    Exit Sub
                End If
                ' With no selected cells, or with whole rows selected, cut, paste and freeze are
                ' turned off, and clear stays on only when some cell is selected.
                If m_iSelRowCnt > 0 OrElse m_iSelCellCnt < 1 Then
                    'If there are no cells selected or if entire rows are selected
                    If m_iSelCellCnt = 0 Then
                        mnuClear.Enabled = False
                    Else
                        mnuClear.Enabled = True
                    End If
                    mnuCut.Enabled = False
                    mnuPaste.Enabled = False
                    mnuFreeze.Enabled = False
                Else
                    If Not CellInLocationOrDeviceNumberFieldIsSelected() Then
                        mnuCut.Enabled = True
                        mnuCopy.Enabled = True
                        mnuPaste.Enabled = True
                    Else
                        mnuCut.Enabled = False
                        mnuPaste.Enabled = False
                    End If
                End If
            Case "ColumnCtxtMenu"

                If PLGridView.Columns.Item(0).Selected OrElse PLGridView.Columns.Item(1).Selected Then
                    Do While iCnt <> Me.ColumnCtxtMenu.Items.Count
                        Select Case Me.ColumnCtxtMenu.Items(iCnt).Name
                            Case "ctxtSetToAuto", "ctxtFreezeCol", "ctxtAddFieldOrGrp"
                                Me.ColumnCtxtMenu.Items.Item(iCnt).Enabled = True
                            Case Else
                                Me.ColumnCtxtMenu.Items.Item(iCnt).Enabled = False
                        End Select
                        iCnt += 1
                    Loop
                Else
                    Do While iCnt <> Me.ColumnCtxtMenu.Items.Count
                        'disable set to auto if location or device id is selected
                        If Me.ColumnCtxtMenu.Items(iCnt).Name = "ctxtSetToAuto" Then
                            Me.ColumnCtxtMenu.Items.Item(iCnt).Enabled = False
                        ElseIf m_iSelColCnt > 1 AndAlso Me.ColumnCtxtMenu.Items(iCnt).Name = "ctxtRenameField" Then
                            Me.ColumnCtxtMenu.Items.Item(iCnt).Enabled = False
                        Else
                            Me.ColumnCtxtMenu.Items.Item(iCnt).Enabled = True
                        End If
                        iCnt += 1
                    Loop
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Applies the mouse-up rule whenever a column's state changes: when column 0 or 1 changes
    ''' while column 2 is selected, every value column is unselected.
    ''' </summary>
    Private Sub PLGridView_ColumnStateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnStateChangedEventArgs) Handles PLGridView.ColumnStateChanged
        Dim i As Integer
        If e.Column.Index = 0 OrElse e.Column.Index = 1 Then
            If PLGridView.Columns.Count > 2 AndAlso PLGridView.Columns.Item(2).Selected Then
                For i = 2 To PLGridView.Columns.Count - 1
                    PLGridView.Columns.Item(i).Selected = False
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Snapshots the grid and selection sizes. For example, 6 columns by 20 rows make 120 cells, so
    ''' m_bAllSelected is True only when all 120 are selected; an empty grid has 0 of 0 and also
    ''' counts as all selected.
    ''' </summary>
    Private Sub UpdateCounts()
        m_iColCnt = PLGridView.Columns.Count
        m_iRowCnt = PLGridView.Rows.Count
        m_iCellCnt = m_iColCnt * m_iRowCnt
        m_iSelCellCnt = PLGridView.SelectedCells.Count
        m_iSelColCnt = PLGridView.SelectedColumns.Count
        m_iSelRowCnt = PLGridView.SelectedRows.Count
        If m_iSelCellCnt = m_iCellCnt Then
            m_bAllSelected = True
        Else
            m_bAllSelected = False
        End If
    End Sub


    ''' <summary>
    ''' True when any selected cell lies in column 0 or 1; the menu handlers use it to keep cut and
    ''' paste away from those columns.
    ''' </summary>
    Private Function CellInLocationOrDeviceNumberFieldIsSelected() As Boolean
        Dim i As Integer
        For i = 0 To PLGridView.SelectedCells.Count - 1
            If PLGridView.SelectedCells(i).ColumnIndex < 2 Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Resets the per-list position, count and header state before mnuOpen_Click loads another
    ''' file, and marks the list as saved. The location table is emptied, so row indexes from the
    ''' previous list are not reused.
    ''' </summary>
    Private Sub ClearVars()
        'Clear Variables in case an open is called
        m_oldRow = 0
        m_oldCol = 2
        m_iRowCount = 0
        m_oHeadersHash.Clear()
        m_ChangesSaved = True
        m_iRow = 0
        m_iCol = 0

        'For Freezingand Unfreezing column frozen, we only need one level of undo
        m_iFrozenCol = 0

        'variables that track the grid and selection counts
        m_iColCnt = 0
        m_iRowCnt = 0
        m_iSelCellCnt = 0
        m_iCellCnt = 0
        m_iSelRowCnt = 0
        m_iSelColCnt = 0
        m_bAllSelected = False

        'Used to track the last index of each location for adding participants
        m_LastRowOfLocHash.Clear()
    End Sub

    ''' <summary>
    ''' Enables menu-bar items from the live selection. Full-row mode turns clear on, and cut,
    ''' paste, remove and rename off. A selection touching column 0 or 1 turns paste, cut, remove
    ''' and rename off. Otherwise the cell actions are on, and remove and rename need full-column
    ''' mode.
    ''' </summary>
    Private Sub PLGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PLGridView.SelectionChanged
        If PLGridView.SelectionMode <> DataGridViewSelectionMode.FullRowSelect Then
            If CellInLocationOrDeviceNumberFieldIsSelected() = True Then
                mnuPaste.Enabled = False
                mnuCut.Enabled = False
                mnuRemoveField.Enabled = False
                mnuRenameField.Enabled = False
            Else
                mnuPaste.Enabled = True
                mnuCopy.Enabled = True
                mnuClear.Enabled = True
                mnuCut.Enabled = True
                If PLGridView.SelectionMode = DataGridViewSelectionMode.FullColumnSelect Then
                    mnuRemoveField.Enabled = True
                    mnuRenameField.Enabled = True
                Else
                    mnuRemoveField.Enabled = False
                    mnuRenameField.Enabled = False
                End If
            End If
        Else
            'Full row selection
            mnuPaste.Enabled = False
            mnuClear.Enabled = True
            mnuCut.Enabled = False
            mnuRemoveField.Enabled = False
            mnuRenameField.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only the row at e.RowIndex, the first of an added batch, gets the menu here; LoadPartList
    ''' sets the menu on its rows directly.
    ''' </summary>
    Private Sub PLGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles PLGridView.RowsAdded
        PLGridView.Rows.Item(e.RowIndex).ContextMenuStrip = Me.ContextMenuStrip1
    End Sub

#End Region

End Class
