' Runs the group-entry, template and participant-list parts of the participant list wizard form.
' Groups typed into txtGroup are checked against existing groups, chosen fields and reserved names
' before going into GroupsView. LoadTemplate and SaveTemplate read and write a small XML file
' holding field keys and group entries; getKeyFromValue turns displayed field text back into keys
' so saved files hold keys rather than display text. SaveParticipantList writes a header of fields
' and groups, then expands each ConfigView row into one participant element per unit. Editing the
' field lists requires m_bAllowEdit, which btnModify sets.
Option Strict Off
Option Explicit On 

Imports VB = Microsoft.VisualBasic
Imports System.Xml

Partial Friend Class frmPList
    Inherits System.Windows.Forms.Form

    Private Sub btnAddGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddGroup.Click
        If txtGroup.Text = "" Then Exit Sub
        ' The second test repeats the empty check above; groups that already exist skip to the
        ' message in the Else branch at the end.
        If (Not ContainsGroup(txtGroup.Text) And txtGroup.Text <> "") Then
            ' This exact-match test catches the common case; the loop below repeats the check
            ' without regard to case.
            If lstFieldsAdded.Items.Contains(txtGroup.Text) Then
                MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgFieldExists1") & " " & ControlChars.Quote & txtGroup.Text & ControlChars.Quote & ".  " & Language.DISPLAYTEXT("plwiz-MsgFieldExists2"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf txtGroup.Text.ToUpper = Language.DISPLAYTEXT("plwiz-FieldLoc").ToString.ToUpper OrElse txtGroup.Text.ToUpper = Language.DISPLAYTEXT("Device #").ToString.ToUpper Then
                MessageBox.Show(txtGroup.Text & " " & Language.DISPLAYTEXT("plwiz-MsgGrpUsed"), "DraleZa - " & Language.DISPLAYTEXT("plwiz-PListWiz"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                Dim i As Integer
                Dim strTemp As String
                For i = 0 To lstFieldsAdded.Items.Count - 1
                    strTemp = CType(lstFieldsAdded.Items(i), String)
                    If txtGroup.Text.ToUpper = strTemp.ToUpper Then
                        MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgFieldExists1") & " " & ControlChars.Quote & txtGroup.Text & ControlChars.Quote & ". " & Language.DISPLAYTEXT("plwiz-MsgFieldExists2"), "DraleZa - " & Language.DISPLAYTEXT("plwiz-PListWiz"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Next

                Dim arTemp() As String
                arTemp = Split(txtGroup.Text, " ")
                ' Splitting on spaces yields one more part than the number of spaces, so equality
                ' means the text is only spaces; for "  " the split gives 3 parts, 3 - 1 = 2 =
                ' length, and nothing is added.
                If (arTemp.Length - 1) <> txtGroup.Text.Length Then
                    m_bModified = True
                    GroupsView.Items.Add(txtGroup.Text)
                End If
            End If
            ' The box is cleared and refocused even when an all-space entry was silently dropped.
            txtGroup.Text = ""
            txtGroup.Select()
        Else
            MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgGrpExists1") & " " & ControlChars.Quote & txtGroup.Text & ControlChars.Quote & ". " & Language.DISPLAYTEXT("plwiz-MsgGrpExists2"), "DraleZa - " & Language.DISPLAYTEXT("plwiz-PListWiz"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' The list context menu is attached only once groups exist; btnRemoveGroup_Click detaches
        ' it when the last one is removed.
        If GroupsView.Items.Count <> 0 Then GroupsView.ContextMenu = CmnuListBox

    End Sub

    Private Sub btnRemoveGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveGroup.Click
        If (GroupsView.SelectedIndices.Count > 0) Then
            m_bModified = True
            ' Working from the last selected index down means each RemoveAt leaves the lower
            ' indices still to be processed at their original positions.
            For i As Integer = GroupsView.SelectedIndices.Count - 1 To 0 Step -1
                Dim index As Integer = GroupsView.SelectedIndices(i)
                GroupsView.Items.RemoveAt(index)
                ' After a removal the item just above it is selected, or the new first item when
                ' index 0 was removed, so keyboard deletes can continue.
                If index > 0 Then
                    index -= 1
                End If
                ' The bounds check covers a list that became empty, where index 0 is no longer
                ' valid.
                If index > -1 And index < GroupsView.Items.Count Then
                    GroupsView.Items.Item(index).Selected = True
                End If
            Next
        End If

        If (GroupsView.Items.Count = 0) Then
            GroupsView.ContextMenu = Nothing
        End If

    End Sub

    Private Sub txtGroup_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGroup.KeyDown
        If e.KeyCode = Keys.Return Then
            ' Enter in the group box acts as the Add button.
            btnAddGroup_Click(btnAddGroup, New System.EventArgs())

        End If
    End Sub

    Private Sub GroupsView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GroupsView.KeyDown
        If e.KeyCode = Keys.Delete Then
            ' Delete in the group list acts as the Remove button.
            btnRemoveGroup_Click(btnRemoveGroup, New System.EventArgs())
        End If
    End Sub

    Private Sub lblCName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCName.Click, lblCPartNum.Click
        'GO TO STEP ONE...TEMPLATE NAME
        m_iCurStep = 1
        ChangeStep(False)

    End Sub

    Private Sub lblCFieldNum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCFieldNum.Click
        'GO TO STEP 3...FIELDS
        m_iCurStep = 3
        ChangeStep(False)
    End Sub

    Private Sub lblCGroupNum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCGroupNum.Click
        ' m_iCurStep is left as it is, so ChangeStep works from the current step.
        ChangeStep(False)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' The item at index 0 can never be deleted.
        If TempView.SelectedIndices.Count > 0 AndAlso TempView.SelectedItems(0).Index > 0 Then
            ' Templates live as "<name>.tpc" in the template folder; if no file exists the list
            ' entry is removed without asking.
            If IO.File.Exists(PListData.m_oSettings.TEMPLATEPATH & "\" & TempView.SelectedItems(0).Text & ".tpc") Then
                If MsgBox(Language.DISPLAYTEXT("plwiz-DeleteChkMsg"), MsgBoxStyle.YesNo, Language.DISPLAYTEXT("plwiz-TPDash") & Language.DISPLAYTEXT("plwiz-PListWiz")) = MsgBoxResult.Yes Then
                    IO.File.Delete(PListData.m_oSettings.TEMPLATEPATH & "\" & TempView.SelectedItems(0).Text & ".tpc")
                Else
                    ' Declining the prompt leaves both the file and the list entry in place.
                    Exit Sub
                End If
            End If
            Dim lastIndex As Integer = TempView.SelectedItems(0).Index
            TempView.SelectedItems(0).Remove()
            If lastIndex > 0 Then
                lastIndex -= 1
            End If
            If lastIndex > -1 And lastIndex < TempView.Items.Count Then
                TempView.Items.Item(lastIndex).Selected = True
            End If
        End If

    End Sub

    Private Sub TempView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TempView.KeyDown
        If e.KeyCode = Keys.Delete Then
            btnDelete_Click(btnDelete, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Appends the template's fields and groups to lstFieldsAdded and GroupsView without clearing
    ''' them first, so callers must clear the lists beforehand if a fresh load is wanted.
    ''' </summary>
    Private Sub LoadTemplate(ByVal CurTemplate As String)
        Dim xmlIn As XmlDocument = New XmlDocument
        Dim xmlPNode As XmlElement
        Dim xmlANode As XmlAttribute
        Dim xmlTemp As XmlElement
        Dim lvTemp As ListViewItem

        If IO.File.Exists(CurTemplate) Then
            Try
                ' With no resolver, the load does not fetch external DTDs or entities referenced
                ' by the file.
                xmlIn.XmlResolver = Nothing
                xmlIn.Load(CurTemplate)
                ' Any exception here, including a child node that is not an element, ends the
                ' loop; items already added stay in the lists and the exception text is shown.
                For Each xmlPNode In xmlIn.DocumentElement.ChildNodes
                    Select Case xmlPNode.Name
                        Case "field"    'it's a field item
                            ' Fields are stored as keys; when the lookup returns text it is shown,
                            ' otherwise the stored text is shown as is.
                            If Not Language.DISPLAYTEXT(xmlPNode.InnerText) Is Nothing Then
                                Me.lstFieldsAdded.Items.Add(Language.DISPLAYTEXT(xmlPNode.InnerText))
                            Else
                                Me.lstFieldsAdded.Items.Add(xmlPNode.InnerText)
                            End If
                        Case "group"
                            'it's a group heading
                            lvTemp = Me.GroupsView.Items.Add(xmlPNode.InnerText)
                            Try
                                ' GetAttribute returns an empty string when "checked" is missing,
                                ' and converting that to Boolean throws, so such groups load
                                ' unchecked.
                                lvTemp.Checked = CType(xmlPNode.GetAttribute("checked"), System.Boolean)
                            Catch ex As Exception
                                lvTemp.Checked = False
                            End Try
                    End Select
                Next
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        End If
        lvTemp = Nothing
        xmlIn = Nothing
        xmlPNode = Nothing
        xmlTemp = Nothing
        xmlANode = Nothing
    End Sub

    ''' <summary>
    ''' Writes the current field and group lists to m_sCustomName in the layout LoadTemplate reads.
    ''' Exceptions are not caught here and reach the caller.
    ''' </summary>
    Public Sub SaveTemplate()
        Dim i As Integer
        Dim xmlOut As XmlDocument = New XmlDocument
        xmlOut.PreserveWhitespace = False
        Dim xDNode As XmlElement
        Dim xTNode As XmlElement
        Dim xmlTNode As XmlElement
        Dim xmlTWriter As XmlTextWriter
        'Create a new node for our template (root node of the doc)
        xTNode = xmlOut.CreateElement("template")
        'Insert the node at the beginning of the document
        xmlOut.AppendChild(xTNode)

        'create the node for the next list item

        For i = 0 To lstFieldsAdded.Items.Count - 1
            xDNode = xmlOut.CreateElement("field")
            ' Stored as keys through getKeyFromValue, which LoadTemplate turns back into display
            ' text.
            xDNode.InnerText = getKeyFromValue(CType(lstFieldsAdded.Items(i), String))
            xTNode.AppendChild(xDNode)
        Next

        For i = 0 To GroupsView.Items.Count - 1
            xDNode = xmlOut.CreateElement("group")
            xDNode.InnerText = GroupsView.Items(i).Text
            ' Boolean.ToString gives "True" or "False", which the Boolean conversion in
            ' LoadTemplate reads back.
            xDNode.SetAttribute("checked", GroupsView.Items(i).Checked.ToString)
            xTNode.AppendChild(xDNode)
        Next
        ' A Nothing encoding makes the writer use UTF-8; Formatting.None below writes the XML
        ' without indentation.
        xmlTWriter = New XmlTextWriter(m_sCustomName, Nothing)
        xmlTWriter.Formatting = Xml.Formatting.None
        xmlOut.Save(xmlTWriter)
        xmlTWriter.WriteEndDocument()
        xmlTWriter.Close()
        xmlTWriter = Nothing
        xTNode = Nothing
        xDNode = Nothing
        xmlTNode = Nothing

    End Sub

    Private Sub frmPList_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' While the shared data is on hold the form refuses to close, matching btnCancel_Click.
        If PListData.m_bOnHold Then
            e.Cancel = True
            Exit Sub
        End If
        If Not m_bFinished Then
            ' Closing before the wizard finishes clears the shared list name, so code reading it
            ' afterwards sees an empty name.
            PListData.m_sPListName = ""
        End If

    End Sub

    Private Sub TempView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TempView.SelectedIndexChanged
        ChangeItems()
    End Sub

    ''' <summary>
    ''' Reverses the display-text lookup for the known field keys, comparing the whole string; the
    ''' display text for "City", for example, returns "City". Cases are tried in order, so if two
    ''' keys share display text the earlier key wins. Text matching no key, such as a group name, is
    ''' returned unchanged.
    ''' </summary>
    Public Function getKeyFromValue(ByVal Value As String) As String
        Select Case Value
            Case Language.DISPLAYTEXT("Last Name").ToString
                Return "Last Name"
            Case Language.DISPLAYTEXT("First Name").ToString
                Return "First Name"
            Case Language.DISPLAYTEXT("Device ID").ToString
                Return "Device ID"
            Case Language.DISPLAYTEXT("Voting Weight").ToString
                Return "Voting Weight"
            Case Language.DISPLAYTEXT("Address 1").ToString
                Return "Address 1"
            Case Language.DISPLAYTEXT("Address 2").ToString
                Return "Address 2"
            Case Language.DISPLAYTEXT("City").ToString
                Return "City"
            Case Language.DISPLAYTEXT("State/Province").ToString
                Return "State/Province"
            Case Language.DISPLAYTEXT("Zip/Postal Code").ToString
                Return "Zip/Postal Code"
            Case Language.DISPLAYTEXT("Country").ToString
                Return "Country"
            Case Language.DISPLAYTEXT("Phone").ToString
                Return "Phone"
            Case Language.DISPLAYTEXT("Mobile").ToString
                Return "Mobile"
            Case Language.DISPLAYTEXT("Fax").ToString
                Return "Fax"
            Case Language.DISPLAYTEXT("Company").ToString
                Return "Company"
            Case Language.DISPLAYTEXT("Title").ToString
                Return "Title"
            Case Language.DISPLAYTEXT("Email").ToString
                Return "Email"
            Case Language.DISPLAYTEXT("Department").ToString
                Return "Department"
            Case Language.DISPLAYTEXT("Student ID").ToString
                Return "Student ID"
            Case Language.DISPLAYTEXT("Location").ToString
                Return "Location"
            Case Language.DISPLAYTEXT("Device #").ToString
                Return "Device #"
            Case Else
                'assume it's a group name
                Return Value
        End Select
    End Function

    ''' <summary>
    ''' Writes the whole participant list to outfile and returns True on success. On any exception
    ''' it closes the writer if one was opened, shows the error and returns False. Existing output
    ''' is deleted before writing.
    ''' </summary>
    Public Function SaveParticipantList(ByVal outfile As String) As Boolean
        Dim bHeadResult As Boolean = True
        Dim xmlOut As XmlDocument = New XmlDocument
        Dim xmlTNode As XmlDocumentFragment = xmlOut.CreateDocumentFragment
        Dim xmlPNode As XmlElement
        Dim xmlHNode As XmlElement
        Dim xmlTWriter As XmlTextWriter
        Dim i, countSet, topIndex, bottomIndex As Integer
        Dim s() As String
        Dim Auto As Boolean
        Try
            'first write the participant list header
            xmlHNode = xmlOut.CreateElement("participantlist")
            'Insert the node at the beginning of the document
            xmlOut.AppendChild(xmlHNode)

            xmlHNode = xmlOut.CreateElement("headeritems")
            ' The count adds 2 for the fixed "Location" and "Device #" items written first; 3
            ' fields and 2 groups give count 7.
            xmlHNode.SetAttribute("count", lstFieldsAdded.Items.Count + GroupsView.Items.Count + 2)
            xmlPNode = xmlOut.CreateElement("item")
            xmlPNode.InnerText = "Location"
            xmlPNode.SetAttribute("type", "field")
            xmlHNode.AppendChild(xmlPNode)
            xmlPNode = xmlOut.CreateElement("item")
            xmlPNode.InnerText = "Device #"
            xmlPNode.SetAttribute("type", "field")
            xmlHNode.AppendChild(xmlPNode)

            For i = 0 To lstFieldsAdded.Items.Count - 1
                xmlPNode = xmlOut.CreateElement("item")
                xmlPNode.InnerText = getKeyFromValue(lstFieldsAdded.Items(i).ToString)
                xmlPNode.SetAttribute("type", "field")
                xmlHNode.AppendChild(xmlPNode)
            Next
            For i = 0 To GroupsView.Items.Count - 1
                xmlPNode = xmlOut.CreateElement("item")
                xmlPNode.InnerText = GroupsView.Items(i).Text
                xmlPNode.SetAttribute("type", "group")
                xmlPNode.SetAttribute("checked", GroupsView.Items(i).Checked.ToString)
                xmlHNode.AppendChild(xmlPNode)
            Next
            xmlTNode.AppendChild(xmlHNode)

            xmlHNode = xmlOut.CreateElement("participants")
            For i = 0 To ConfigView.Items.Count - 1
                ' Column 1 holds either a range "low - high", giving one participant per unit
                ' number, or a bracketed count such as "[3]", giving that many participants with
                ' unit id "Auto". "5 - 8" yields unit ids 5, 6, 7 and 8.
                If Not ConfigView.Items(i).SubItems(1).Text.IndexOf(" - ") = -1 Then
                    s = Split(ConfigView.Items(i).SubItems(1).Text, " - ")
                    ' Val reads the leading number and gives 0 for non-numeric text; when the top
                    ' value is below the bottom one the inner loop adds no participants for that
                    ' row.
                    bottomIndex = Val(s(0))
                    topIndex = Val(s(1))
                    Auto = False
                Else
                    bottomIndex = 1
                    topIndex = Val(ConfigView.Items(i).SubItems(1).Text.Replace("[", "").Replace("]", ""))
                    Auto = True
                End If
                For j As Integer = bottomIndex To topIndex
                    xmlPNode = xmlOut.CreateElement("participant")
                    ' A row whose location text equals the localized "Auto" label is written as
                    ' the fixed value "Auto", keeping the file independent of language.
                    If ConfigView.Items(i).Text = Language.DISPLAYTEXT("plwiz-Auto") Then
                        xmlPNode.SetAttribute("location", "Auto")
                    Else
                        xmlPNode.SetAttribute("location", ConfigView.Items(i).Text)
                    End If
                    If Auto Then
                        xmlPNode.SetAttribute("unitid", "Auto")
                    Else
                        xmlPNode.SetAttribute("unitid", j.ToString)
                    End If
                    xmlPNode.SetAttribute("id", "")
                    xmlHNode.AppendChild(xmlPNode)
                    ' countSet counts every participant written across all rows and becomes the
                    ' participants count attribute.
                    countSet += 1
                Next
            Next
            xmlHNode.SetAttribute("count", countSet.ToString)
            xmlTNode.AppendChild(xmlHNode)

            ' The fragment holds headeritems and then participants, so both land under the root in
            ' that order.
            xmlOut.DocumentElement.AppendChild(xmlTNode)

            If IO.File.Exists(outfile) Then
                IO.File.Delete(outfile)
            End If
            xmlTWriter = New XmlTextWriter(outfile, Nothing)
            xmlTWriter.Formatting = Xml.Formatting.None
            xmlOut.Save(xmlTWriter)
            xmlTWriter.WriteEndDocument()
            xmlTWriter.Close()
            xmlTWriter = Nothing
        Catch ex As Exception
            bHeadResult = False
            If xmlTWriter IsNot Nothing Then
                Try
                    xmlTWriter.Close()
                Catch
                End Try
                xmlTWriter = Nothing
            End If
            MessageBox.Show(ex.ToString)
        End Try
        xmlOut = Nothing
        xmlTNode = Nothing
        xmlHNode = Nothing
        xmlPNode = Nothing
        Return bHeadResult
    End Function

    Private Sub optCurrent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCurrent.CheckedChanged
        If optCurrent.Checked Then
            ' Fires on both checking and unchecking, refilling ConfigView with fixed or auto
            ' locations to match the option.
            FillDefaultLocations()
        Else
            FillDefaultAutoLocations()
        End If
    End Sub

    Private Sub mnuClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearAll.Click
        ConfigView.Items.Clear()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Does nothing while the shared data is on hold; the Closing handler also blocks closing
        ' in that state.
        If Not PListData.m_bOnHold Then Me.Close()
    End Sub

    Private Sub btnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModify.Click
        ' Editing stays off until this is set; SwapListBoxFields exits at once while it is False.
        m_bAllowEdit = True
        EnableEditingControls(True)
    End Sub

    Private Sub FillValidFieldsHash()
        ' Cleared first so repeated calls rebuild the set instead of adding again. Keys and values
        ' are the same display text.
        Me.ValidFields.Clear()
        ' "Location" and "Device #" are left out, so SwapListBoxFields never moves them between
        ' the lists.
        ValidFields.Add(Language.DISPLAYTEXT("First Name"), Language.DISPLAYTEXT("First Name"))
        ValidFields.Add(Language.DISPLAYTEXT("Last Name"), Language.DISPLAYTEXT("Last Name"))
        ValidFields.Add(Language.DISPLAYTEXT("Device ID"), Language.DISPLAYTEXT("Device ID"))
        ValidFields.Add(Language.DISPLAYTEXT("Voting Weight"), Language.DISPLAYTEXT("Voting Weight"))
        ValidFields.Add(Language.DISPLAYTEXT("Address 1"), Language.DISPLAYTEXT("Address 1"))
        ValidFields.Add(Language.DISPLAYTEXT("Address 2"), Language.DISPLAYTEXT("Address 2"))
        ValidFields.Add(Language.DISPLAYTEXT("City"), Language.DISPLAYTEXT("City"))
        ValidFields.Add(Language.DISPLAYTEXT("State/Province"), Language.DISPLAYTEXT("State/Province"))
        ValidFields.Add(Language.DISPLAYTEXT("Zip/Postal Code"), Language.DISPLAYTEXT("Zip/Postal Code"))
        ValidFields.Add(Language.DISPLAYTEXT("Country"), Language.DISPLAYTEXT("Country"))
        ValidFields.Add(Language.DISPLAYTEXT("Phone"), Language.DISPLAYTEXT("Phone"))
        ValidFields.Add(Language.DISPLAYTEXT("Mobile"), Language.DISPLAYTEXT("Mobile"))
        ValidFields.Add(Language.DISPLAYTEXT("Fax"), Language.DISPLAYTEXT("Fax"))
        ValidFields.Add(Language.DISPLAYTEXT("Company"), Language.DISPLAYTEXT("Company"))
        ValidFields.Add(Language.DISPLAYTEXT("Title"), Language.DISPLAYTEXT("Title"))
        ValidFields.Add(Language.DISPLAYTEXT("Email"), Language.DISPLAYTEXT("Email"))
        ValidFields.Add(Language.DISPLAYTEXT("Department"), Language.DISPLAYTEXT("Department"))
        ValidFields.Add(Language.DISPLAYTEXT("Student ID"), Language.DISPLAYTEXT("Student ID"))

    End Sub

    Private Sub SwapListBoxFields(ByRef lstBox As ListBox)
        'this procedure will check to see if the control panel is in edit mode and determine if the selected item is transferable,
        'if so it will add the item to the opposite list and remove it from the source list
        If Not m_bAllowEdit Then Exit Sub
        Dim objTempBox As ListBox
        ' Items move from lstFields to lstFieldsAdded; a source of any other name sends items back
        ' to lstFields.
        If lstBox.Name = "lstFields" Then
            objTempBox = lstFieldsAdded
        Else
            objTempBox = lstFields
        End If

        If lstBox.SelectedItems.Count > 0 Then  'makes sure an item is selected
            ' Only the first selected item is handled per call.
            If ValidFields.Contains(lstBox.SelectedItem) Then   'checks to see if the item is a transferable field
                objTempBox.Items.Add(lstBox.SelectedItem)       'adds it to the opposite list
                lstBox.Items.Remove(lstBox.SelectedItem)            'removes it from the desired list
            Else
                ' An item not among the valid fields is removed from its list without being added
                ' to the other.
                lstBox.Items.Remove(lstBox.SelectedItem)
            End If
        End If

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Checked only while the form and the field step panel are visible.
        If Me.Visible AndAlso pnlStep2.Visible Then
            ' The up/down toolbar is disabled while more than one added field is selected and
            ' enabled again once one or none is selected.
            If lstFieldsAdded.SelectedItems.Count > 1 Then
                tbrUpDown.Enabled = False
            Else
                tbrUpDown.Enabled = True
            End If
        End If
    End Sub
End Class
