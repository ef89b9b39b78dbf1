' Handles two steps of the participant-list wizard form: building an ordered list of fields in
' lstFieldsAdded (chosen from lstFields or typed into txtMyField), and building the location list
' in ConfigView (virtual pad port, COM port, auto-detect total, USB serial). Edits set the shared
' m_bModified flag. m_iCurStep decides whether the shared Delete menu items act on the field list
' (step 2) or on GroupsView (step 3). Key handlers build a ToolBarButtonClickEventArgs for a given
' button index and call the toolbar handlers, so keyboard and toolbar moves run the same code.
' Location rows store either a "min - max" range or a "[n]" total in sub-item 1, and the menu
' handlers parse and rewrite that text.
Partial Friend Class frmPList
	Inherits System.Windows.Forms.Form
	
#Region "PList Fields"

   
    ''' <summary>
    ''' Rejects a typed field name that is empty, matches a group name, matches one of the two
    ''' reserved field names, or matches an existing entry in any letter case. Each rejection shows
    ''' a message and leaves the text box unchanged.
    ''' </summary>
    Private Sub btnAddField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddField.Click
        If txtMyField.Text = "" Then Exit Sub
        If ContainsGroup(txtMyField.Text) Then
            MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgGrpExists1") & " """ & txtMyField.Text & """.  " & Language.DISPLAYTEXT("plwiz-MsgGrpExists2"), "DraleZa - " & Language.DISPLAYTEXT("plwiz-PListWiz"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Both sides are uppercased, so "device #" and "DEVICE #" collide with the reserved
        ' localized names just as the exact spelling does.
        If txtMyField.Text.ToUpper() = Language.DISPLAYTEXT("plwiz-FieldLoc").ToString().ToUpper() OrElse txtMyField.Text.ToUpper() = Language.DISPLAYTEXT("Device #").ToString().ToUpper() Then
            MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgFieldExists1") & " """ & txtMyField.Text & """. " & Language.DISPLAYTEXT("plwiz-MsgFieldExists2"), "DraleZa - " & Language.DISPLAYTEXT("plwiz-PListWiz"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Items.Contains only finds exact matches, so an exact duplicate goes to the Else message
        ' below, and the loop here catches entries that differ only in case.
        If Not lstFieldsAdded.Items.Contains(txtMyField.Text) And Not (txtMyField.Text = "") Then
            For i As Integer = 0 To lstFieldsAdded.Items.Count - 1
                Dim item As String = lstFieldsAdded.Items(i)
                If txtMyField.Text.ToUpper() = item.ToUpper() Then
                    MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgFieldExists1") & " " & txtMyField.Text & ". " & Language.DISPLAYTEXT("plwiz-MsgFieldExists2"), "DraleZa - " & Language.DISPLAYTEXT("plwiz-PListWiz"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Next
            ' Split with no delimiter splits on spaces, so Length - 1 is the number of spaces.
            ' When that equals the text length, the text is all spaces: "   " gives 4 parts and 4
            ' - 1 = 3, so it is not added, while "A B" gives 2 parts and 1 <> 3, so it is added.
            Dim sField() As String = Split(txtMyField.Text)
            If sField.Length - 1 <> txtMyField.Text.Length() Then
                m_bModified = True
                lstFieldsAdded.Items.Add(txtMyField.Text)
            End If
            ' The box is cleared and refocused even when an all-space entry was silently skipped.
            txtMyField.Text = ""
            txtMyField.Select()
            ' The list's context menu is attached only once the list has at least one entry.
            If lstFieldsAdded.Items.Count <> 0 Then
                lstFieldsAdded.ContextMenu = CmnuListBox
            End If
        Else
            MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgFieldExists1") & " """ & txtMyField.Text & """. " & Language.DISPLAYTEXT("plwiz-MsgFieldExists2"), "DraleZa - " & Language.DISPLAYTEXT("plwiz-PListWiz"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Only a check sets PListData.m_blnGroups; unchecking the box leaves the flag as it was.
    ''' </summary>
    Private Sub chkUseGroups_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseGroups.CheckedChanged
        If chkUseGroups.Checked Then
            PListData.m_blnGroups = True
        End If
    End Sub

    ''' <summary>
    ''' Deletes through the shared context menu, acting on the list that belongs to the current
    ''' wizard step.
    ''' </summary>
    Private Sub mnuDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDel.Click
        Select Case m_iCurStep
            Case 2
                m_bAllowEdit = True
                EnableEditingControls(True)
                If PListData.blnIsTemplate Then
                    lstFields.Enabled = True
                    txtMyField.Enabled = True
                End If
                Dim i As Integer
                ' The loop bound is the selection count taken at the start, so SwapListBoxFields
                ' runs once per originally selected item.
                For i = 0 To lstFieldsAdded.SelectedItems.Count - 1
                    SwapListBoxFields(lstFieldsAdded)
                Next
            Case 3
                If GroupsView.SelectedIndices.Count > 0 Then
                    Dim i As Integer
                    Dim itm As Integer
                    m_bModified = True
                    ' Walks the selected indices from last to first so that removing an item does
                    ' not shift the lower indices still waiting to be removed.
                    For i = GroupsView.SelectedIndices.Count - 1 To 0 Step -1
                        itm = GroupsView.SelectedIndices(i)
                        GroupsView.Items.RemoveAt(itm)
                        ' After a removal, the item just above the removed one is selected, or
                        ' index 0 if the first item was removed. The range check skips this when
                        ' the list is now empty.
                        If itm > 0 Then itm = itm - 1
                        If itm > -1 And itm < GroupsView.Items.Count Then
                            GroupsView.Items(itm).Selected = True
                        End If
                    Next
                End If

                ' Without items the context menu is removed, matching how it is attached only to
                ' non-empty lists.
                If GroupsView.Items.Count = 0 Then
                    GroupsView.ContextMenu = Nothing
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Removes every entry of the current step's list. In step 2 this goes item by item through
    ''' SwapListBoxFields; in step 3 GroupsView is cleared outright.
    ''' </summary>
    Private Sub mnuDelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelAll.Click
        Select Case m_iCurStep
            Case 2
                EnableEditingControls(True)
                m_bAllowEdit = True
                Dim i As Integer
                For i = 0 To lstFieldsAdded.Items.Count - 1
                    ' The pass count is fixed from the starting item count, and each pass selects
                    ' whatever sits at index 0 before calling SwapListBoxFields.
                    lstFieldsAdded.SetSelected(0, True)
                    SwapListBoxFields(lstFieldsAdded)
                Next
                lstFieldsAdded.ContextMenu = Nothing
            Case 3
                m_bModified = True
                GroupsView.Items.Clear()
                GroupsView.ContextMenu = Nothing
        End Select
    End Sub
    ''' <summary>
    ''' Enter in the text box runs the same checks and add path as the Add button.
    ''' </summary>
    Private Sub txtMyField_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMyField.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnAddField_Click(btnAddField, New System.EventArgs())
        End If
    End Sub
    ''' <summary>
    ''' Selecting the whole name each time the form is activated lets typing replace it.
    ''' </summary>
    Private Sub frmPList_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtNamePlist.SelectAll()
    End Sub
    ''' <summary>
    ''' Reorders the selected field by button index: 0 to the top, 1 up one, 2 down one, 3 to the
    ''' bottom. For example, with A, B, C and C selected (c = 2), button 1 swaps positions 1 and 2
    ''' to give A, C, B, and the selection follows to index 1.
    ''' </summary>
    Private Sub tbrUpDown_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrUpDown.ButtonClick
        Dim c As Integer
        Dim a As String
        If lstFieldsAdded.SelectedIndex <> -1 Then
            m_bModified = True
            c = lstFieldsAdded.SelectedIndex
            Select Case Me.tbrUpDown.Buttons.IndexOf(e.Button)
                Case 0
                    ' Nothing happens when the item is already first or is the only item.
                    If c <> 0 And lstFieldsAdded.Items.Count > 1 Then
                        a = CStr(lstFieldsAdded.Items(c))
                        ' The item is removed by value and reinserted at index 0, so every item
                        ' above it moves down by one.
                        lstFieldsAdded.Items.Remove(lstFieldsAdded.Items(c))
                        lstFieldsAdded.Items.Insert(0, a)
                        lstFieldsAdded.SetSelected(0, True)
                    End If
                Case 1
                    If c > 0 Then
                        a = CStr(lstFieldsAdded.Items(c - 1))
                        lstFieldsAdded.Items(c - 1) = lstFieldsAdded.Items(c)
                        lstFieldsAdded.Items(c) = a
                        ' The old position is deselected before the new one is selected so that
                        ' only the moved item stays highlighted.
                        lstFieldsAdded.SetSelected(c, False)
                        lstFieldsAdded.SetSelected(c - 1, True)
                    End If
                Case 2
                    If c < lstFieldsAdded.Items.Count - 1 Then
                        a = CStr(lstFieldsAdded.Items(c + 1))
                        lstFieldsAdded.Items(c + 1) = lstFieldsAdded.Items(c)
                        lstFieldsAdded.Items(c) = a
                        lstFieldsAdded.SetSelected(c, False)
                        lstFieldsAdded.SetSelected(c + 1, True)
                    End If
                Case 3
                    ' The copy is appended before the original is removed. Remove deletes the
                    ' first equal entry, which is the original at index c.
                    If c <> lstFieldsAdded.Items.Count - 1 And lstFieldsAdded.Items.Count > 1 Then
                        a = CStr(lstFieldsAdded.Items(c))
                        lstFieldsAdded.Items.Add(a)
                        lstFieldsAdded.Items.Remove(lstFieldsAdded.Items(c))
                        lstFieldsAdded.SetSelected(lstFieldsAdded.Items.Count - 1, True)
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Button 0 moves the selected available fields into the added list, and button 1 moves the
    ''' selected added fields back. m_bModified is set before knowing whether anything is selected.
    ''' </summary>
    Private Sub tbrAddRemove_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrAddRemove.ButtonClick
        Dim i As Integer
        Dim s As Object
        m_bModified = True
        Select Case Me.tbrAddRemove.Buttons.IndexOf(e.Button)
            Case 0
                For i = 0 To lstFields.SelectedItems.Count - 1
                    ' Each pass reads SelectedItems(0), with the pass count fixed at the start, so
                    ' every originally selected item is checked in turn before it is swapped.
                    s = lstFields.SelectedItems(0)
                    ' A clash with a group name stops the whole add. Items swapped in earlier
                    ' passes stay in the added list.
                    If ContainsGroup(s) Then
                        MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgGrpExists1") & " """ & s & """.  " & Language.DISPLAYTEXT("plwiz-MsgGrpExists2"), "DraleZa - " & Language.DISPLAYTEXT("plwiz-PListWiz"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    SwapListBoxFields(lstFields)
                Next
                If lstFieldsAdded.Items.Count > 0 Then lstFieldsAdded.ContextMenu = CmnuListBox
            Case 1
                ' For templates, taking fields back out re-enables the source list and the
                ' custom-field box.
                If PListData.blnIsTemplate Then
                    lstFields.Enabled = True
                    txtMyField.Enabled = True
                End If
                For i = 0 To lstFieldsAdded.SelectedItems.Count - 1
                    SwapListBoxFields(lstFieldsAdded)
                Next
                If lstFieldsAdded.Items.Count = 0 Then lstFieldsAdded.ContextMenu = Nothing
        End Select
    End Sub
    
    ''' <summary>
    ''' Double-clicking moves the item only while the other list is enabled. The same guard appears
    ''' on lstFields below.
    ''' </summary>
    Private Sub lstFieldsAdded_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFieldsAdded.DoubleClick
        If lstFields.Enabled = True Then
            SwapListBoxFields(CType(sender, ListBox))
        End If
    End Sub

    ''' <summary>
    ''' Alt+PageUp, Alt+Up, Alt+Down and Alt+PageDown map to toolbar buttons 0 to 3, and Alt+Left
    ''' maps to the remove button. Other keys, and keys without Alt, do nothing here.
    ''' </summary>
    Private Sub lstFieldsAdded_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFieldsAdded.KeyDown
        If e.Alt Then
            Select Case (e.KeyCode)
                Case Keys.PageUp
                    tbrUpDown_ButtonClick(tbrUpDown, New ToolBarButtonClickEventArgs(tbrUpDown.Buttons(0)))
                Case Keys.Up
                    tbrUpDown_ButtonClick(tbrUpDown, New ToolBarButtonClickEventArgs(tbrUpDown.Buttons(1)))
                Case Keys.Down
                    tbrUpDown_ButtonClick(tbrUpDown, New ToolBarButtonClickEventArgs(tbrUpDown.Buttons(2)))
                Case Keys.PageDown
                    tbrUpDown_ButtonClick(tbrUpDown, New ToolBarButtonClickEventArgs(tbrUpDown.Buttons(3)))
                Case Keys.Left
                    tbrAddRemove_ButtonClick(tbrAddRemove, New ToolBarButtonClickEventArgs(tbrAddRemove.Buttons(1)))
                Case Else
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Alt+Right adds the selected available fields, mirroring Alt+Left on the added list.
    ''' </summary>
    Private Sub lstFields_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFields.KeyDown
        If e.Alt And e.KeyCode = Keys.Right Then
            tbrAddRemove_ButtonClick(tbrAddRemove, New ToolBarButtonClickEventArgs(tbrAddRemove.Buttons(0)))
        End If
    End Sub

    Private Sub lstFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.DoubleClick
        If lstFieldsAdded.Enabled = True Then
            SwapListBoxFields(CType(sender, ListBox))
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The location context menu appears only for a right-click while manual configuration is
    ''' chosen. Remove and Modify items show only when a row is selected, and Clear All shows only
    ''' when rows exist.
    ''' </summary>
    Private Sub ConfigView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ConfigView.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right And optManual.Checked Then
            If ConfigView.SelectedIndices.Count > 0 Then
                mnuRemove.Visible = True
                mnuModify.Visible = True
                ' Range editing is disabled for the auto-detect row, because its sub-item holds a
                ' "[n]" total rather than a "min - max" range.
                If ConfigView.SelectedItems.Item(0).Text = Language.DISPLAYTEXT("plwiz-Auto") Then
                    MenuItem6.Enabled = False
                Else
                    MenuItem6.Enabled = True
                End If
                mnuSpacer.Visible = True
            Else
                mnuRemove.Visible = False
                mnuModify.Visible = False
                mnuSpacer.Visible = False
            End If
            If ConfigView.Items.Count > 0 Then
                mnuClearAll.Visible = True
            Else
                mnuClearAll.Visible = False
            End If
            mnuConfig.Show(ConfigView, New Point(e.X, e.Y))
        End If
    End Sub


    ''' <summary>
    ''' Adds one location row with image index 12, and for fixed locations a default participant
    ''' range of "1 - 5". Virtual pad and USB rows are inserted at the top, while COM and
    ''' auto-detect rows are appended.
    ''' </summary>
    Private Sub AddLocation(ByVal NewLocType As TPLocType)
        Dim LocNum As Long
        Dim s As String
        Dim i As Short
        
        Select Case NewLocType
            Case TPLocType.vPad
                ' Only one virtual pad row is allowed, detected as any row whose text is numeric.
                For i = 0 To ConfigView.Items.Count - 1
                    If IsNumeric(ConfigView.Items(i).Text) Then
                        MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgVPLocExists"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Next
                Dim Inputbox As New frmInput
                ' Val of text that does not start with a number yields 0, which fails the range
                ' check below, so such input becomes port 1001, as does any value above 65535.
                LocNum = Val(Inputbox.ShowInputBox(Me, Language.DISPLAYTEXT("plwiz-EntPortNum"), "1001"))
                Inputbox = Nothing
                If LocNum < 1 Or LocNum > 65535 Then
                    LocNum = 1001
                End If
                With ConfigView.Items.Insert(0, LocNum.ToString(), 12)
                    .SubItems.Add("1 - 5")
                End With
            Case TPLocType.Comport
                Dim Inputbox As New frmInput
                s = Inputbox.ShowInputBox(Me, Language.DISPLAYTEXT("plwiz-EntCOMPortNum"), "")
                Inputbox = Nothing
                If s = "" Then Exit Sub
                ' Val reads leading digits, so "3" and "3x" both give COM3. Only 1 to 32 are
                ' accepted, and an existing row with the same COM name blocks the add.
                LocNum = Val(s)
                If LocNum > 0 And LocNum < 33 Then
                    For i = 0 To ConfigView.Items.Count - 1
                        If ConfigView.Items(i).Text = "COM" & LocNum.ToString Then
                            MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgLocExists"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Next
                    With ConfigView.Items.Add("COM" & LocNum, 12)
                        .SubItems.Add("1 - 5")
                    End With
                Else
                    MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgCOMNumeric"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case TPLocType.AutoDetect
                Dim Inputbox As New frmInput
                s = Inputbox.ShowInputBox(Me, Language.DISPLAYTEXT("plwiz-MsgEntTotParts"), "5")
                Inputbox = Nothing
                If s = "" Then Exit Sub
                ' The total is clamped the same way as in MenuItem1_Click: values outside 1 to
                ' 9999, including a non-numeric 0, become 5. The total is stored in brackets to
                ' tell it apart from a range.
                LocNum = Val(s)
                If LocNum < 1 Or LocNum > 9999 Then
                    LocNum = 5
                End If
                With ConfigView.Items.Add(Language.DISPLAYTEXT("plwiz-Auto"), 12)
                    .SubItems.Add("[" & LocNum.ToString() & "]")
                End With
            Case TPLocType.USB
                Dim Inputbox As New frmInput
                s = Inputbox.ShowInputBox(Me, Language.DISPLAYTEXT("plwiz-EntUSBSer"), "")
                Inputbox = Nothing
                ' Serial numbers may contain only ASCII letters and digits, checked one character
                ' at a time after uppercasing.
                Dim validChars As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
                If s <> "" Then
                    For i = 0 To s.Length - 1
                        If validChars.IndexOf(s.Substring(i, 1).ToUpper()) = -1 Then
                            MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgValidSer"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Next
                    For i = 0 To ConfigView.Items.Count - 1
                        ' The serial is uppercased both for the duplicate check and for the row
                        ' text, so "ab12" and "AB12" count as the same location. Empty input adds
                        ' nothing.
                        If ConfigView.Items(i).Text = "USB[" & s.ToUpper & "]" Then
                            MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgLocExists"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Next
                    With ConfigView.Items.Insert(0, "USB[" & s.ToUpper & "]", 12)
                        .SubItems.Add("1 - 5")
                    End With
                End If

        End Select
    End Sub

    Private Sub mnuRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        If ConfigView.SelectedIndices.Count > 0 Then
            ' Only the first selected row is removed, even if more are selected.
            ConfigView.SelectedItems.Item(0).Remove()
        End If
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        If ConfigView.SelectedIndices.Count > 0 Then
            Dim min, max As Integer
            Dim InputBox As New frmInput
            Dim viewRange() As String
            ' Reads the current range from text such as "2 - 8" (min 2, max 8). A row without " -
            ' ", such as a "[5]" total, starts from 1 to 5 instead.
            If ConfigView.SelectedItems.Item(0).SubItems(1).Text.IndexOf(" - ") <> -1 Then
                viewRange = Split(ConfigView.SelectedItems.Item(0).SubItems(1).Text, " - ")
                min = Val(viewRange(0))
                max = Val(viewRange(1))
            Else
                min = 1
                max = 5
            End If
            ' The row text is rebuilt from min and max only when the dialog returns True.
            ' Otherwise the existing range is kept.
            If InputBox.ShowInputBox(Me, Language.DISPLAYTEXT("plwiz-EntPartRange"), min, max) Then
                ConfigView.SelectedItems.Item(0).SubItems(1).Text = min.ToString() & " - " & max.ToString()
            End If
            InputBox = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Replaces the selected row's sub-item with a "[n]" participant total. An empty reply leaves
    ''' the row unchanged, and out-of-range or non-numeric input becomes 5.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        If ConfigView.SelectedIndices.Count > 0 Then
            Dim partNum As Integer
            Dim Inputbox As New frmInput
            Dim s As String = Inputbox.ShowInputBox(Me, Language.DISPLAYTEXT("plwiz-MsgEntTotParts"), "5")
            If s = "" Then Exit Sub
            partNum = Val(s)
            If partNum < 1 Or partNum > 9999 Then
                partNum = 5
            End If
            ConfigView.SelectedItems.Item(0).SubItems(1).Text = "[" & partNum.ToString() & "]"
            Inputbox = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The four add-location menu items each pass one location type to AddLocation, which does all
    ''' of the prompting and validation.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        AddLocation(TPLocType.vPad)
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        AddLocation(TPLocType.Comport)
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        AddLocation(TPLocType.AutoDetect)
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        AddLocation(TPLocType.USB)
    End Sub
End Class
