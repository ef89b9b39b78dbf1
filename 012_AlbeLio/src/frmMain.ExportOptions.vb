' Handles the export-options page of the main form. It shows a question's answers, turns answer,
' delimiter and join radio buttons into settings in m_tExport, and lets the user reorder, blank,
' join and delete rows in DataView. Each DataView row's Tag marks its kind: "A", "Q", "R", "B"
' (blank), "J" (join) or a numeric value. Almost every change ends by calling BuildExport(True)
' and then DoEvents, but only once m_bDataLoaded is set. So m_tExport, m_bDataLoaded and the order
' of DataView rows are the state these handlers share.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Windows.Forms.Application
Imports Microsoft.Win32


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Private Event Definitions"

#Region "Misc Form Events"

    ''' <summary>
    ''' Fills AnswerView with the answers of the question selected in QuestionView. The selected
    ''' item's Tag is used as the index into m_tQnA.
    ''' </summary>
    Private Sub QuestionView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuestionView.SelectedIndexChanged
        ' When the selection becomes empty, SelectedItems.Item(0) throws and the Catch swallows
        ' it. AnswerView is left cleared, which is the intended result for "nothing selected".
        Try
            AnswerView.Items.Clear()
            ' Answers is read from 1 to AnswerCnt, while list positions start at 0. So answer n
            ' goes to AnswerView item n - 1; for example, answer 1 gets its AnswerVal subitem on
            ' item 0.
            For nAnsIndex As Integer = 1 To m_tQnA(QuestionView.SelectedItems.Item(0).Tag).AnswerCnt
                AnswerView.Items.Add(m_tQnA(QuestionView.SelectedItems.Item(0).Tag).Answers(nAnsIndex).AnswerTxt, 13)
                AnswerView.Items.Item(nAnsIndex - 1).SubItems.Add(m_tQnA(QuestionView.SelectedItems.Item(0).Tag).Answers(nAnsIndex).AnswerVal)
            Next nAnsIndex
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Misc Option Radio Button Events"

    ''' <summary>
    ''' Switches the export to show every answer. If DataView has no "A" row yet, it adds one first,
    ''' so the layout holds a place for answers.
    ''' </summary>
    Private Sub optAnsAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAnsAll.CheckedChanged
        Dim nAnsIndex As Integer
        Dim nQstIndex As Integer
        Dim lstViewItem As ListViewItem

        nQstIndex = -1
        nAnsIndex = -1
        ' The loop does not stop at a match. The indexes it keeps are those of the last "A" and
        ' the last "Q" rows, or -1 when a kind is absent.
        For nListIndex As Integer = 0 To DataView.Items.Count - 1
            Select Case CStr(DataView.Items(nListIndex).Tag)
                Case "A"
                    nAnsIndex = nListIndex
                Case "Q"
                    nQstIndex = nListIndex
            End Select
        Next nListIndex
        ' A new "A" row goes directly under the "Q" row. For example, with "Q" at index 2 it is
        ' inserted at 3. With no "Q" row it is appended at the end.
        If nAnsIndex = -1 Then
            If nQstIndex <> -1 Then
                lstViewItem = DataView.Items.Insert(nQstIndex + 1, DISPLAYTEXT.Item("Ans+"), 14)
                lstViewItem.Tag = "A" : lstViewItem.ForeColor = System.Drawing.Color.Blue
            Else
                lstViewItem = DataView.Items.Add(DISPLAYTEXT.Item("Ans+"), 14)
                lstViewItem.Tag = "A" : lstViewItem.ForeColor = System.Drawing.Color.Blue
            End If
        End If
        m_tExport.JustCorrect = False
        m_tExport.ShowAnswers = True
        ' m_bASelected copies the state of optAnsNone, not of this button. It is False whenever an
        ' answer-showing option is the checked one.
        m_bASelected = optAnsNone.Checked

        lstViewItem = Nothing
    End Sub

    ''' <summary>
    ''' Same row handling as optAnsAll_CheckedChanged. The only difference is that JustCorrect is
    ''' set True, so the export is limited to correct answers.
    ''' </summary>
    Private Sub optAnsCor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAnsCor.CheckedChanged
        Dim nAnsIndex As Integer = -1
        Dim nQstIndex As Integer = -1
        Dim lstViewItem As ListViewItem
        For nListIndex As Integer = 0 To DataView.Items.Count - 1
            Select Case CStr(DataView.Items(nListIndex).Tag)
                Case "A"
                    nAnsIndex = nListIndex
                Case "Q"
                    nQstIndex = nListIndex
            End Select
        Next nListIndex
        If nAnsIndex = -1 Then
            If nQstIndex <> -1 Then
                lstViewItem = DataView.Items.Insert(nQstIndex + 1, DISPLAYTEXT.Item("Ans+"), 14)
                lstViewItem.Tag = "A" : lstViewItem.ForeColor = System.Drawing.Color.Blue
            Else
                lstViewItem = DataView.Items.Add(DISPLAYTEXT.Item("Ans+"), 14)
                lstViewItem.Tag = "A" : lstViewItem.ForeColor = System.Drawing.Color.Blue
            End If
        End If
        m_tExport.ShowAnswers = True
        m_tExport.JustCorrect = True
        m_bASelected = optAnsNone.Checked
        lstViewItem = Nothing
    End Sub

    ''' <summary>
    ''' Turns answer output off and takes the "A" row out of DataView.
    ''' </summary>
    Private Sub optAnsNone_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAnsNone.CheckedChanged
        For nListIndex As Integer = 0 To DataView.Items.Count - 1
            If CStr(DataView.Items(nListIndex).Tag) = "A" Then
                ' Exit For is required here. The loop bound was fixed before the removal, so going
                ' on after removing a row would index one past the shrunken collection. At most
                ' one "A" row is removed.
                DataView.Items.Remove(DataView.Items(nListIndex))
                Exit For
            End If
        Next nListIndex
        m_tExport.ShowAnswers = False
        m_bASelected = optAnsNone.Checked
    End Sub

    ''' <summary>
    ''' Each delimiter option writes its separator into m_tExport.Delimiter and rebuilds the
    ''' preview. Before data is loaded, only the setting is stored and no rebuild happens.
    ''' </summary>
    Private Sub optDelimiter0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDelimiter0.CheckedChanged
        m_tExport.Delimiter = ","
        If m_bDataLoaded Then
            BuildExport(True)
            ' DoEvents lets the form repaint the rebuilt export before the handler returns.
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Private Sub optDelimiter1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDelimiter1.CheckedChanged
        m_tExport.Delimiter = ";"
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Private Sub optDelimiter3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDelimiter3.CheckedChanged
        m_tExport.Delimiter = " "
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Private Sub optDelimiter2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDelimiter2.CheckedChanged
        m_tExport.Delimiter = vbTab
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' The custom delimiter is whatever txtDelimiter holds at the moment the option changes. Later
    ''' edits to the box are not picked up by this handler.
    ''' </summary>
    Private Sub optDelimiter4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDelimiter4.CheckedChanged
        txtDelimiter.Focus()
        m_tExport.Delimiter = txtDelimiter.Text
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' The fixed-width options reuse m_tExport.Delimiter with a run of spaces. Each higher-numbered
    ''' option uses a longer run.
    ''' </summary>
    Private Sub optFixed0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optFixed0.CheckedChanged
        m_tExport.Delimiter = "     "
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Private Sub optFixed1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optFixed1.CheckedChanged
        m_tExport.Delimiter = "          "
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Private Sub optFixed2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optFixed2.CheckedChanged
        m_tExport.Delimiter = "               "
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Private Sub optFixed3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optFixed3.CheckedChanged
        m_tExport.Delimiter = "                    "
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' This option moves focus to txtFixed but leaves m_tExport.Delimiter as it is. The rebuild
    ''' therefore uses the value set by whichever option ran before.
    ''' </summary>
    Private Sub optFixed4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optFixed4.CheckedChanged
        txtFixed.Focus()
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' The join options set m_tExport.JoinDelimiter, which BuildExport reads, and follow the same
    ''' rebuild-if-loaded pattern as the delimiter options.
    ''' </summary>
    Private Sub optJoin0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optJoin0.CheckedChanged
        m_tExport.JoinDelimiter = " "
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Private Sub optJoin1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optJoin1.CheckedChanged
        m_tExport.JoinDelimiter = ";"
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Private Sub optJoin2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optJoin2.CheckedChanged
        m_tExport.JoinDelimiter = vbTab
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Private Sub optJoin3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optJoin3.CheckedChanged
        m_tExport.JoinDelimiter = ","
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' The custom join separator is taken from txtJoin when the option changes.
    ''' </summary>
    Private Sub optJoin4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optJoin4.CheckedChanged
        txtJoin.Focus()
        m_tExport.JoinDelimiter = txtJoin.Text
        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

#End Region

#Region "Data View Toolbar Events"

    ''' <summary>
    ''' Moves a DataView row by swapping its Text, Tag and ForeColor with other rows, not by moving
    ''' the ListViewItem objects. Image index and subitems therefore stay at their positions.
    ''' Direction 0 moves the row up one, 1 down one, 2 to the top and 3 to the bottom. The
    ''' selection follows the moved values.
    ''' </summary>
    Private Sub MoveItem(ByVal Direction As Integer, ByVal ItemIndex As Integer)

        Dim lstViewItem As ListViewItem = Nothing
        Dim nIndex As Integer
        Dim nLastIndex As Integer
        Dim sTextTemp As String
        Dim sTagTemp As String
        Dim cColorTemp As System.Drawing.Color
        Dim bFound As Boolean

        ' ItemIndex is clamped into 0..Count-1. Nothing happens unless there are at least two
        ' rows.
        If ItemIndex < 0 Then ItemIndex = 0
        If ItemIndex > DataView.Items.Count - 1 Then ItemIndex = DataView.Items.Count - 1
        If DataView.Items.Count > 1 Then
            Select Case Direction
                ' Moving up. If the chosen row is the last row and is a "J", that join row is
                ' deleted instead of being moved.
                Case 0
                    bFound = True
                    If (DataView.Items.Count - 1) = ItemIndex Then
                        If DataView.Items(DataView.Items.Count - 1).Tag.ToString = "J" Then ' Correct bug for move items when the Items.Count = 1 not working to the top
                            lstViewItem = DataView.Items(DataView.Items.Count - 1)
                            DataView.Items.Remove(lstViewItem)
                            bFound = False
                        End If
                    End If
                    If bFound Then
                        If ItemIndex <> 0 Then
                            ' The IsNumeric test keeps numeric tags out of the "J" comparisons. A
                            ' "J" row at index 3 or later may move up. A "J" row at index 1 or 2
                            ' stays put through Exit Select, so a join can never reach the top two
                            ' rows.
                            If Not IsNumeric(DataView.Items(ItemIndex).Tag) Then
                                If DataView.Items(ItemIndex).Tag.ToString = "J" And _
                                        DataView.Items(ItemIndex).Index > 2 Then

                                ElseIf DataView.Items(ItemIndex).Tag.ToString = "J" Then
                                    Exit Select
                                End If
                            End If

                            ' nLastIndex equals ItemIndex. The chosen row's values are swapped
                            ' with the row above. For example, rows [X, Y, Z] with index 2 become
                            ' [X, Z, Y].
                            nLastIndex = DataView.Items(ItemIndex).Index
                            sTextTemp = DataView.Items(ItemIndex).Text
                            sTagTemp = DataView.Items(ItemIndex).Tag
                            cColorTemp = DataView.Items(ItemIndex).ForeColor
                            DataView.Items(ItemIndex).Text = DataView.Items(nLastIndex - 1).Text
                            DataView.Items(ItemIndex).Tag = DataView.Items(nLastIndex - 1).Tag
                            DataView.Items(ItemIndex).ForeColor = DataView.Items(nLastIndex - 1).ForeColor
                            DataView.Items(nLastIndex - 1).Text = sTextTemp
                            DataView.Items(nLastIndex - 1).Tag = sTagTemp
                            DataView.Items(nLastIndex - 1).ForeColor = cColorTemp

                            ' Selection moves with the values, so repeated clicks keep moving the
                            ' same entry.
                            DataView.Items(nLastIndex).Selected = False
                            DataView.Items(nLastIndex - 1).Selected = True
                        End If
                    End If
                ' Moving down is skipped for the last row.
                Case 1
                    If (DataView.Items(ItemIndex).Index) < (DataView.Items.Count - 1) Then

                        bFound = True
                        If DataView.Items.Count > 2 Then
                            ' This is the special case where the row at index 1 moves down onto a
                            ' "J" at index 2. That join row is removed instead. For example, [A,
                            ' B, J, C] with B selected becomes [A, B, C] and no swap happens.
                            If (Not IsNumeric(DataView.Items(2).Tag)) AndAlso _
                                        ((DataView.Items(2).Tag = "J") And (DataView.Items(ItemIndex).Index = 1)) Then

                                lstViewItem = DataView.Items(2)
                                DataView.Items.Remove(lstViewItem)
                                bFound = False
                            End If
                        End If

                        ' After the checks, the chosen row's values are swapped with the row
                        ' below. For example, [X, Y, Z] with index 0 becomes [Y, X, Z].
                        If bFound AndAlso ((((DataView.Items(ItemIndex).Tag.ToString) = "J" And _
                                                (DataView.Items(ItemIndex).Index) < (DataView.Items.Count - 1))) Or _
                                            (Not (DataView.Items(ItemIndex).Tag.ToString) = "J")) Then

                            nLastIndex = DataView.Items.Item(ItemIndex).Index
                            sTextTemp = DataView.Items(ItemIndex).Text
                            sTagTemp = DataView.Items(ItemIndex).Tag
                            cColorTemp = DataView.Items(ItemIndex).ForeColor
                            DataView.Items(ItemIndex).Text = DataView.Items(nLastIndex + 1).Text
                            DataView.Items(ItemIndex).Tag = DataView.Items(nLastIndex + 1).Tag
                            DataView.Items(ItemIndex).ForeColor = DataView.Items(nLastIndex + 1).ForeColor
                            DataView.Items(nLastIndex + 1).Text = sTextTemp
                            DataView.Items(nLastIndex + 1).Tag = sTagTemp
                            DataView.Items(nLastIndex + 1).ForeColor = cColorTemp

                            DataView.Items(nLastIndex).Selected = False
                            DataView.Items(nLastIndex + 1).Selected = True
                        End If

                    End If
                ' Moving to the top needs at least three rows and is not done for the row at index
                ' 1.
                Case 2
                    If (((Not DataView.Items(ItemIndex).Index = 1) And _
                                    (DataView.Items.Count - 1) > 1)) = True Then

                        nLastIndex = DataView.Items(ItemIndex).Index
                        sTextTemp = DataView.Items(ItemIndex).Text
                        sTagTemp = DataView.Items(ItemIndex).Tag
                        cColorTemp = DataView.Items(ItemIndex).ForeColor
                        ' Rows 0..nLastIndex-1 each shift down one place, then the saved values go
                        ' to row 0. For example, [a, b, c, d] with index 3 becomes [d, a, b, c].
                        For nIndex = nLastIndex To 1 Step -1
                            DataView.Items(nIndex).Text = DataView.Items(nIndex - 1).Text
                            DataView.Items(nIndex).Tag = DataView.Items(nIndex - 1).Tag
                            DataView.Items(nIndex).ForeColor = DataView.Items(nIndex - 1).ForeColor
                        Next
                        DataView.Items(0).Text = sTextTemp
                        DataView.Items(0).Tag = sTagTemp
                        DataView.Items(0).ForeColor = cColorTemp

                        DataView.Items(ItemIndex).Selected = False
                        DataView.Items(nLastIndex).Selected = False
                        DataView.Items(0).Selected = True

                    End If
                ' Moving to the bottom needs at least four rows, because Count - 2 must exceed 1.
                Case 3
                    If (((Not DataView.Items(ItemIndex).Index = DataView.Items.Count) And _
                                    (DataView.Items.Count - 2) > 1)) = True Then

                        nLastIndex = DataView.Items(ItemIndex).Index
                        sTextTemp = DataView.Items(ItemIndex).Text
                        sTagTemp = DataView.Items(ItemIndex).Tag
                        cColorTemp = DataView.Items(ItemIndex).ForeColor
                        ' Rows after nLastIndex each shift up one place, then the saved values go
                        ' to the last row. For example, [a, b, c, d] with index 1 becomes [a, c,
                        ' d, b].
                        For nIndex = nLastIndex To (DataView.Items.Count - 2)
                            DataView.Items(nIndex).Text = DataView.Items(nIndex + 1).Text
                            DataView.Items(nIndex).Tag = DataView.Items(nIndex + 1).Tag
                            DataView.Items(nIndex).ForeColor = DataView.Items(nIndex + 1).ForeColor
                        Next
                        DataView.Items(DataView.Items.Count - 1).Text = sTextTemp
                        DataView.Items(DataView.Items.Count - 1).Tag = sTagTemp
                        DataView.Items(DataView.Items.Count - 1).ForeColor = cColorTemp
                        DataView.Items(nLastIndex).Selected = False
                        DataView.Items(DataView.Items.Count - 1).Selected = True

                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Toolbar buttons map to MoveItem directions. Button 0 moves to the top (2), button 1 moves up
    ''' (0), button 2 moves down (1) and button 3 moves to the bottom (3). A selected row is
    ''' required.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        Dim bGenFile As Boolean
        If DataView.SelectedItems.Count = 0 Then
            MessageBox.Show(DISPLAYTEXT.Item("TB1ClkSelItem"), DISPLAYTEXT.Item("TP-Reps"))
        Else
            Select Case ToolBar1.Buttons.IndexOf(e.Button)
                Case 0
                    bGenFile = True
                    MoveItem(2, DataView.SelectedItems(0).Index)
                Case 1
                    bGenFile = True
                    MoveItem(0, DataView.SelectedItems(0).Index)
                Case 2
                    bGenFile = True
                    MoveItem(1, DataView.SelectedItems(0).Index)
                Case 3
                    bGenFile = True
                    MoveItem(3, DataView.SelectedItems(0).Index)
            End Select
            ' bGenFile stays False for any other button, so clicks on those skip the rebuild.
            If m_bDataLoaded And bGenFile Then
                BuildExport(True)
                System.Windows.Forms.Application.DoEvents()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The layout-editing buttons: 0 inserts a blank row, 1 inserts a join row and 3 deletes a
    ''' blank or join row. Other button indexes do nothing.
    ''' </summary>
    Private Sub ToolBar2_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar2.ButtonClick
        Dim nSelIndex As Integer
        Dim lstViewItem As ListViewItem

        Select Case ToolBar2.Buttons.IndexOf(e.Button)
            ' The blank row is inserted at the selected index, so it lands above the selected row.
            ' It is tagged "B" and shown in red.
            Case 0 ' blank
                If DataView.SelectedItems.Count = 0 Then
                    MessageBox.Show(DISPLAYTEXT.Item("TB2ClkBlank"), DISPLAYTEXT.Item("TP-Reps"))
                Else
                    If Not DataView.SelectedItems Is Nothing Then
                        nSelIndex = DataView.SelectedItems(0).Index
                    Else
                        nSelIndex = DataView.Items.Count + 1
                    End If
                    lstViewItem = DataView.Items.Insert(nSelIndex, "Blank", 14)
                    lstViewItem.Tag = "B" : lstViewItem.ForeColor = System.Drawing.Color.Red
                    lstViewItem.EnsureVisible()
                    If m_bDataLoaded Then
                        BuildExport(True)
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    lstViewItem = Nothing
                End If
            ' A join row tagged "J" is inserted between the selected row and the one below it.
            Case 1 ' join
                If DataView.SelectedItems.Count = 0 Then
                    MessageBox.Show(DISPLAYTEXT.Item("TB2ClkJoin").ToString, DISPLAYTEXT.Item("TP-Reps").ToString)
                    Exit Sub
                Else

                    If Not (DataView.SelectedItems Is Nothing) Then
                        ' The selected row must not be the last one, because a join needs a row
                        ' after it.
                        If (((DataView.Items.Count >= 1) And (DataView.SelectedItems(0).Index) < (DataView.Items.Count - 1))) = True Then
                            ' Neither the selected row nor the next one may be an "A", "Q" or "R"
                            ' row. Only other kinds can be joined.
                            If CStr(DataView.SelectedItems(0).Tag) <> "A" AndAlso _
                                        CStr(DataView.SelectedItems(0).Tag) <> "Q" AndAlso _
                                        CStr(DataView.SelectedItems(0).Tag) <> "R" AndAlso _
                                        CStr(DataView.Items(DataView.SelectedItems(0).Index + 1).Tag) <> "A" AndAlso _
                                        CStr(DataView.Items(DataView.SelectedItems(0).Index + 1).Tag) <> "Q" AndAlso _
                                        CStr(DataView.Items(DataView.SelectedItems(0).Index + 1).Tag) <> "R" Then

                                ' A join is refused when either neighbour is already a "J". This
                                ' prevents two join rows in a row.
                                If Not CStr(DataView.Items((DataView.SelectedItems(0).Index) + 1).Tag) = "J" And _
                                        Not CStr(DataView.SelectedItems(0).Tag) = "J" Then

                                    nSelIndex = DataView.SelectedItems(0).Index + 1
                                    lstViewItem = DataView.Items.Insert(nSelIndex, "  +", 14)
                                    lstViewItem.Tag = "J" : lstViewItem.ForeColor = System.Drawing.Color.Gray
                                    lstViewItem.EnsureVisible()

                                Else
                                    MsgBox(DISPLAYTEXT.Item("TB2ClkJoined"), MsgBoxStyle.Information, DISPLAYTEXT.Item("TP-Reps"))
                                End If
                            Else
                                MsgBox(DISPLAYTEXT.Item("TB2ClkCantJoin"), MsgBoxStyle.Information, DISPLAYTEXT.Item("TP-Reps"))
                            End If

                        Else
                            MsgBox(DISPLAYTEXT.Item("TB2ClkInsert"), MsgBoxStyle.Information, DISPLAYTEXT.Item("TP-Reps"))
                        End If

                    End If
                End If
                ' The rebuild runs after every join click once data is loaded, including clicks
                ' that were refused with a message.
                If m_bDataLoaded Then
                    BuildExport(True)
                    System.Windows.Forms.Application.DoEvents()
                End If
                lstViewItem = Nothing
            ' Deletes the selected row only if it is a blank ("B") or join ("J") row.
            ' Numeric-tagged, "A", "Q" and "R" rows are left untouched.
            Case 3 ' Del
                If DataView.SelectedItems.Count = 0 Then
                    MessageBox.Show(DISPLAYTEXT.Item("TB2ClkDel"), DISPLAYTEXT.Item("TP-Reps"))
                Else
                    nSelIndex = DataView.SelectedItems(0).Index
                    ' The IsNumeric test keeps numeric tags out of the "B"/"J" text comparisons.
                    If Not IsNumeric(DataView.SelectedItems(0).Tag) Then
                        If DataView.SelectedItems(0).Tag = "B" OrElse DataView.SelectedItems(0).Tag = "J" Then
                            DataView.Items.Remove(DataView.SelectedItems.Item(0))
                            ' After removal, the row that slid into the same index is selected, if
                            ' one exists. For example, deleting index 2 of four rows selects the
                            ' old index 3. Deleting the last row leaves nothing selected.
                            If (DataView.Items.Count > 0) AndAlso (nSelIndex < DataView.Items.Count) Then
                                DataView.Items.Item(nSelIndex).Selected = True
                            End If
                            If m_bDataLoaded Then
                                BuildExport(True)
                                System.Windows.Forms.Application.DoEvents()
                            End If
                        End If
                    End If
                End If
        End Select

    End Sub

#End Region

    ''' <summary>
    ''' Double-clicking SessionView or BackupView acts as a shortcut for the page's main button. The
    ''' checks run in this order: Next, when it shows its normal caption and is enabled; then the
    ''' first visible extract button among PPP, session XML and part list.
    ''' </summary>
    Private Sub SessionView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SessionView.DoubleClick, BackupView.DoubleClick
        If btnNext.Text = CStr(DISPLAYTEXT.Item("btnNext")) AndAlso btnNext.Enabled = True Then
            btnNext_Click(Me.btnNext, e)
        ElseIf BtnExtractPPP.Visible = True Then
            BtnExtractPPP_Click(Me.BtnExtractPPP, e)
        ElseIf Me.BtnExtractSessionXML.Visible = True Then
            BtnExtractSessionXML_Click(Me.BtnExtractSessionXML, e)
        ElseIf Me.BtnExtractPartList.Visible = True Then
            btnExtractPartList_Click(Me.BtnExtractPartList, e)
        End If
    End Sub

#End Region

End Class
