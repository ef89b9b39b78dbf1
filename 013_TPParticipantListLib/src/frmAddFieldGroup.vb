' Lets the user build a list of new names: groups when the sender string is "group", custom
' participant fields otherwise. A name is rejected if it is already in the caller's header table
' or in the new list. The constructor shares the caller's table and sets the mode, which decides
' whether list items get checkboxes and which captions SetFormText shows. New names collect in a
' separate table that ReturnNewHeaders hands back after Finish. Any other way of closing sets that
' table to Nothing, so callers must check for Nothing.
Option Explicit On

Public Class frmAddFieldGroup

    Private m_oNewHeadersHash As New Hashtable
    Private m_oHeadersHash As New Hashtable
    Private m_bSaveNewHeaders As Boolean = False
    Private m_sSender As String

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        ' Empty input is ignored, but focus still returns to the text box below.
        If txtAdd.Text <> "" Then

            If m_sSender = "group" Then
                ' Hashtable keys compare case-sensitively by default, so "Team" and "team" are
                ' both accepted.
                If (Not m_oHeadersHash.Contains(txtAdd.Text)) AndAlso (Not m_oNewHeadersHash.Contains(txtAdd.Text)) Then
                    ' A new group starts with the string "False"; GroupsView_ItemChecked later
                    ' overwrites it with a Boolean check state.
                    m_oNewHeadersHash.Add(txtAdd.Text, "False")
                    GroupFieldView.Items.Add(txtAdd.Text)
                    txtAdd.Text = ""
                Else
                    MsgBox(Language.DISPLAYTEXT("plwiz-MsgGrpExists1") & " """ & txtAdd.Text & _
                           """. " & Language.DISPLAYTEXT("plwiz-MsgFieldExists2"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                           Language.DISPLAYTEXT("plwiz-TPDash") & Language.DISPLAYTEXT("plwiz-PListWiz"))
                End If
            Else

                If (Not m_oHeadersHash.Contains(txtAdd.Text)) AndAlso (Not m_oNewHeadersHash.Contains(txtAdd.Text)) Then
                    ' A custom field maps its name to the upper-cased name, so "Age" stores "AGE".
                    m_oNewHeadersHash.Add(txtAdd.Text, txtAdd.Text.ToUpper)
                    GroupFieldView.Items.Add(txtAdd.Text)
                    txtAdd.Text = ""
                Else
                    MsgBox(Language.DISPLAYTEXT("plwiz-MsgFieldExists1") & " """ & txtAdd.Text & _
                           """. " & Language.DISPLAYTEXT("plwiz-MsgFieldExists2"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                           Language.DISPLAYTEXT("plwiz-TPDash") & Language.DISPLAYTEXT("plwiz-PListWiz"))
                End If
            End If
        End If
        txtAdd.Focus()

    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim lIndex As Integer

        If GroupFieldView.SelectedItems.Count > 0 Then
            ' Walks the selection from last to first, so removing an item does not shift the index
            ' of selections still to be handled.
            For lIndex = GroupFieldView.SelectedItems.Count - 1 To 0 Step -1

                Dim nSelIndex As Integer = GroupFieldView.SelectedIndices(lIndex)

                ' m_oHeadersHash is the caller's own table, so removing an existing header here
                ' removes it for the caller too. Hashtable.Remove does nothing for a missing key.
                m_oHeadersHash.Remove(GroupFieldView.Items.Item(nSelIndex).Text)
                m_oNewHeadersHash.Remove(GroupFieldView.Items.Item(nSelIndex).Text)
                GroupFieldView.Items.RemoveAt(nSelIndex)

                ' Moves the selection to the item before the removed one, or keeps index 0 when
                ' the first item was removed.
                If nSelIndex > 0 Then
                    nSelIndex = nSelIndex - 1
                End If

                ' Skips selecting when the list is now empty.
                If nSelIndex > -1 And nSelIndex < GroupFieldView.Items.Count Then
                    GroupFieldView.Items(nSelIndex).Selected = True
                End If

            Next lIndex
        End If
    End Sub

    Public Function ReturnNewHeaders() As Hashtable
        Return m_oNewHeadersHash
    End Function

    Public Sub New(ByRef oHeaders As Hashtable, ByVal sSender As String)
        MyBase.New()

        ' Keeps the caller's table object itself, not a copy.
        m_oHeadersHash = oHeaders
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_sSender = sSender

        If m_sSender = "group" Then
            GroupFieldView.CheckBoxes = True
        Else
            GroupFieldView.CheckBoxes = False
        End If


    End Sub

    Public Sub SetFormText()
        '
        ' set text for all controls on this form
        ' from localizable resources.
        '

        btnAdd.Text = Language.DISPLAYTEXT("Add")
        btnRemove.Text = Language.DISPLAYTEXT("plwiz-Remove")

        Me.Text = Language.DISPLAYTEXT("InfoDlg-PartInfo")
        btnFinish.Text = Language.DISPLAYTEXT("Finish")
        btnCancel.Text = Language.DISPLAYTEXT("Cancel")

        ' Group mode and field mode reuse the same labels with different captions. Field mode
        ' blanks Label13.
        If m_sSender = "group" Then
            Me.Label9.Text = Language.DISPLAYTEXT("plwiz-CreateGrp")
            Me.Label13.Text = Language.DISPLAYTEXT("plwiz-GrpInTeamComp")
            Me.Label12.Text = Language.DISPLAYTEXT("plwiz-AddGroups")
            Me.lblFieldGrp.Text = Language.DISPLAYTEXT("plwiz-InclGroups")

        Else
            Me.Label9.Text = Language.DISPLAYTEXT("plwiz-AddCustom")
            Me.Label13.Text = ""
            Me.Label12.Text = Language.DISPLAYTEXT("plwiz-AddPartInfo")
            Me.lblFieldGrp.Text = Language.DISPLAYTEXT("plwiz-SelFields")
        End If

    End Sub

    Private Sub GroupsView_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles GroupFieldView.ItemChecked
        ' The indexer adds the key if absent, so checking any listed item records a Boolean state
        ' for it.
        m_oNewHeadersHash(e.Item.Text) = e.Item.Checked
    End Sub

    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        ' Read by FormClosed to decide whether the new names survive.
        m_bSaveNewHeaders = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bSaveNewHeaders = False
        Me.Close()
    End Sub

    Private Sub frmAddFieldGroup_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Closing by Cancel or the window's close box leaves the flag False and discards the new
        ' names.
        If m_bSaveNewHeaders = False Then
            m_oNewHeadersHash = Nothing
        End If
    End Sub

    Private Sub frmAddFieldGroup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Failures in button formatting are swallowed so the captions are still set.
        Try
            DataMethods.FormatFormButtons(Me)
        Catch
        End Try
        SetFormText()
    End Sub
End Class
