' Handles the menu commands that set point values for correct and incorrect answers, and builds
' the report tree and the session drop-down. The point-value handlers prompt for a number and
' check it with VerifyPointValue. They write it as the "cvalue" or "ivalue" attribute on the XML
' question elements in m_oNode that match the selected list rows, mark the session edited, and
' re-run the selection handler to refresh the display. FillReportTree reads the current session
' file to decide whether it is a DraleZa session and stores the result in m_bIsTPSession. It then
' refreshes the session drop-down and rebuilds the fixed set of report nodes. Checking a group
' node in the tree checks or clears all of its reports.
Option Explicit On

Imports System.Xml
Imports System.Windows.Forms

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the correct-answer point value on every selected question. The index of selected
    ''' ListView row i is used directly as the index into m_oNode, so the list rows must stay in the
    ''' same order as the question elements.
    ''' </summary>
    Private Sub MenuItemChgCVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemChgCVal.Click
        Dim iQuesIndex As Integer = 0
        Dim sNewPointVal As String
        Dim dPointVal As Double = 0

        If EditQuesView.SelectedItems.Count = 0 Then
            MessageBox.Show(DISPLAYTEXT("MnuNoItem"), DISPLAYTEXT("TP-Reps"))
            Exit Sub
        End If

        iQuesIndex = EditQuesView.SelectedItems.Item(0).Index

        Try
            ' Cancelling the input box gives an empty string, which VerifyPointValue rejects
            ' without a message, so a cancel leaves everything unchanged.
            sNewPointVal = InputBox(DISPLAYTEXT("MnuItPts"), DISPLAYTEXT("TP-Reps"), , , )

            If Not VerifyPointValue(sNewPointVal, False) Then
                Exit Sub
            Else
                ' Validation rounds to three places only to check the range; the stored value is
                ' rounded to two, so "3.456" is stored as 3.46.
                dPointVal = Math.Round(CDbl(sNewPointVal), 2)
            End If

            For Each anItem As ListViewItem In EditQuesView.SelectedItems

                ' The same value goes on each selected question, not only the first one.
                m_oNode(anItem.Index).SetAttribute("cvalue", CStr(dPointVal))

            Next

        Catch
            ' Any exception here, including a failed conversion or an index outside m_oNode, ends
            ' the handler silently and skips the edited flag and the refresh; attributes already
            ' written in the loop stay written.
            Exit Sub
        End Try

        m_bSessionEdited = True

        ' Calling the selection handler directly redraws the detail labels for the current
        ' selection, so the new value shows at once.
        EditQuesView_SelectedIndexChanged(EditQuesView, e)

    End Sub

    ''' <summary>
    ''' Follows the same flow as the correct-value handler, but writes "ivalue" and passes True to
    ''' VerifyPointValue.
    ''' </summary>
    Private Sub MenuItemChgIVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemChgIVal.Click
        Dim iQuesIndex As Integer = 0
        Dim sNewPointVal As String
        Dim dPointVal As Double = 0
        Dim iZeroLoc As Integer
        Dim sNewPrompt As String

        If EditQuesView.SelectedItems.Count = 0 Then
            MessageBox.Show(DISPLAYTEXT("MnuNoItem"), DISPLAYTEXT("TP-Reps"))
            Exit Sub
        End If

        iQuesIndex = EditQuesView.SelectedItems.Item(0).Index

        Try

            sNewPrompt = DISPLAYTEXT("MnuItPts")
            ' The prompt is the correct-value prompt with its first "1" replaced by "0". If the
            ' localized text has no "1", IndexOf gives -1, Remove throws, and the Catch block ends
            ' the handler before any prompt is shown.
            iZeroLoc = sNewPrompt.IndexOf("1")
            sNewPrompt = sNewPrompt.Remove(sNewPrompt.IndexOf("1"), 1)
            sNewPrompt = sNewPrompt.Insert(iZeroLoc, "0")
            sNewPointVal = InputBox(sNewPrompt, DISPLAYTEXT("TP-Reps"), , , )

            If Not VerifyPointValue(sNewPointVal, True) Then
                Exit Sub
            Else
                dPointVal = Math.Round(CDbl(sNewPointVal), 2)
            End If

            For Each anItem As ListViewItem In EditQuesView.SelectedItems
                m_oNode(anItem.Index).SetAttribute("ivalue", CStr(dPointVal))
            Next

        Catch
            Exit Sub
        End Try

        m_bSessionEdited = True

        EditQuesView_SelectedIndexChanged(EditQuesView, e)

    End Sub

    ''' <summary>
    ''' Shows the question's point values in lblCVal and lblIVal. GetAttribute returns an empty
    ''' string for a missing attribute, so a missing value and an empty value both show the no-value
    ''' text; the first check just handles the case where both are absent in one step.
    ''' </summary>
    Public Sub FillCorIncDefaultLabels(ByRef oQuesNode As XmlElement)
        If Not oQuesNode.HasAttribute("cvalue") AndAlso Not oQuesNode.HasAttribute("ivalue") Then
            Me.lblCVal.Text = DISPLAYTEXT("EQViewNoCVal")
            Me.lblIVal.Text = DISPLAYTEXT("EQViewNoIVal")
            Exit Sub
        End If

        If oQuesNode.GetAttribute("cvalue") <> "" Then
            Me.lblCVal.Text = DISPLAYTEXT("EQViewCVal") & oQuesNode.GetAttribute("cvalue")
        Else
            Me.lblCVal.Text = DISPLAYTEXT("EQViewNoCVal")
        End If

        If oQuesNode.GetAttribute("ivalue") <> "" Then
            Me.lblIVal.Text = DISPLAYTEXT("EQViewIVal") & oQuesNode.GetAttribute("ivalue")
        Else
            Me.lblIVal.Text = DISPLAYTEXT("EQViewNoIVal")
        End If

    End Sub

    'for now, only corrected and incorrect point value
    Public Function VerifyPointValue(ByVal sVal As String, Optional ByVal bInc As Boolean = False) As Boolean
        Dim dVal As Double = 0

        ' Returns True only for numeric text whose value, rounded to three places, lies from 0 to
        ' 10000 inclusive. For example 10000.0004 rounds to 10000 and passes, while 10000.0006
        ' rounds to 10000.001 and fails. Out-of-range entries show a warning; both values of bInc
        ' use the same range.
        If IsNumeric(sVal) Then
            dVal = Math.Round(CDbl(sVal), 3)
            If Not bInc Then
                If dVal < 0 OrElse dVal > 10000 Then
                    MsgBox(DISPLAYTEXT("MnuBadEntry"), MsgBoxStyle.Exclamation, DISPLAYTEXT("MnuBadEntryTitle"))
                    Return False
                End If
            Else
                If dVal < 0 OrElse dVal > 10000 Then
                    MsgBox(DISPLAYTEXT("MnuBadEntry"), MsgBoxStyle.Exclamation, DISPLAYTEXT("MnuBadEntryTitle"))
                    Return False
                End If
            End If

            Return True
        Else
            ' Empty text, as from a cancelled input box, fails without a warning; any other
            ' non-numeric text shows one.
            If sVal <> "" Then MsgBox(DISPLAYTEXT("MnuBadEntry"), MsgBoxStyle.Exclamation, DISPLAYTEXT("MnuBadEntryTitle"))
            Return False
        End If


    End Function

    ''' <summary>
    ''' Rebuilds the report tree from scratch. Each node's Tag is set to its Name so other code can
    ''' identify the chosen report by tag; display texts come from DISPLAYTEXT and may repeat.
    ''' </summary>
    Private Sub FillReportTree()
        Dim nPar As TreeNode
        Dim nChild As TreeNode
        Dim oXMLClient As New XmlDocument
        Dim sAppName As String

        Try

            ' If loading fails, the error text is shown and the method carries on with an empty
            ' document. The next lookup then throws, so the session is treated as DraleZa.
            oXMLClient.Load(USERAPPDATA & "\Current Report\TPSession.xml")

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

        Try
            ' Throws when the session node or the application attribute is missing. Every such
            ' case, and an empty value, counts as a DraleZa session.
            sAppName = oXMLClient.SelectSingleNode("session").Attributes("application").Value
        Catch ex As Exception
            sAppName = "DraleZa"
        End Try

        If sAppName = "" Then
            sAppName = "DraleZa"
        End If

        ' m_bIsTPSession keeps the result for code outside this method; the local sAppName decides
        ' which reports are added below.
        If sAppName = "DraleZa" Then
            m_bIsTPSession = True
        Else
            m_bIsTPSession = False
        End If

        ' The document is needed only for the application name, so the reference is dropped before
        ' the tree is built.
        oXMLClient = Nothing


        With Me.ReportTree
            'reports
            .Nodes.Clear()

            ' The session drop-down is refreshed each time the tree is rebuilt, so it reflects the
            ' current session list and selection.
            FillSessionsDropDown()

            Me.Label31.Text = DISPLAYTEXT("TViewlblDescriptions")
            Me.lblCats.Text = DISPLAYTEXT("TViewlblCats")
            Me.lblDescription.Text = DISPLAYTEXT("TViewDefaultDesc")
            With .Nodes
                'resp question
                nPar = .Add("nResQuesReps", DISPLAYTEXT("TViewnResQuesReps"))
                With nPar
                    .Tag = .Name
                    ' Group nodes use image 7 for both states. Report leaves use 11, while
                    ' nPListWord and nOutline use 12 and also set their selected image.
                    .ImageIndex = 7
                    .SelectedImageIndex = 7
                    nChild = .Nodes.Add("nResQuesChart", DISPLAYTEXT("ResByQuesChart"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                    nChild = .Nodes.Add("nResQues", DISPLAYTEXT("ResByQues"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                End With

                'demographic
                nPar = .Add("nDemoReps", DISPLAYTEXT("TViewnDemoReps"))
                With nPar
                    .Tag = .Name
                    .ImageIndex = 7
                    .SelectedImageIndex = 7
                    nChild = .Nodes.Add("nDemoComp", DISPLAYTEXT("DemoComp"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                    nChild = .Nodes.Add("nGraphComp", DISPLAYTEXT("GraphComp"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                End With

                'par results
                nPar = .Add("nPartResReps", DISPLAYTEXT("TViewnPartResReps"))
                With nPar
                    .Tag = .Name
                    .ImageIndex = 7
                    .SelectedImageIndex = 7
                    nChild = .Nodes.Add("nPartResC-I", DISPLAYTEXT("GradedPartResCorInc"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                    nChild = .Nodes.Add("nPartResPts", DISPLAYTEXT("GradedPartResPtVals"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                    nChild = .Nodes.Add("nPartRes", DISPLAYTEXT("PartRes"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With

                End With

                'results by particpant
                nPar = .Add("nResPartReps", DISPLAYTEXT("TViewnResPartReps"))
                With nPar
                    .Tag = .Name
                    .ImageIndex = 7
                    .SelectedImageIndex = 7
                    nChild = .Nodes.Add("nResPart", DISPLAYTEXT("ResByPart"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                    nChild = .Nodes.Add("nResPartADet", DISPLAYTEXT("ResByPartDet"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                    nChild = .Nodes.Add("nResPartRDet", DISPLAYTEXT("ResByPartRespDet"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With

                End With

                'participant list
                nPar = .Add("nPListReps", DISPLAYTEXT("TViewnPListReps"))
                With nPar
                    .Tag = .Name
                    .ImageIndex = 7
                    .SelectedImageIndex = 7
                    nChild = .Nodes.Add("nPListXL", DISPLAYTEXT("PartList"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                    ' Has the same display text as nPListXL; the two are told apart only by name,
                    ' tag and icon.
                    nChild = .Nodes.Add("nPListWord", DISPLAYTEXT("PartList"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 12
                        .SelectedImageIndex = 12
                    End With

                End With

                'standards
                nPar = .Add("nStdReps", DISPLAYTEXT("TViewnStdReps"))
                With nPar
                    .Tag = .Name
                    .ImageIndex = 7
                    .SelectedImageIndex = 7
                    nChild = .Nodes.Add("nGrpStds", DISPLAYTEXT("GrpStds"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                    nChild = .Nodes.Add("nIndStds", DISPLAYTEXT("IndivStds"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                    nChild = .Nodes.Add("nOAllStds", DISPLAYTEXT("OverallStds"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With

                End With

                'other
                nPar = .Add("nOtherReps", DISPLAYTEXT("TViewnOtherReps"))
                With nPar
                    .Tag = .Name
                    .ImageIndex = 7
                    .SelectedImageIndex = 7
                    nChild = .Nodes.Add("nAttend", DISPLAYTEXT("Attendance"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                    nChild = .Nodes.Add("nIndScor", DISPLAYTEXT("IndivScoring"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                    ' These three reports are added only for DraleZa sessions, so a lookup by
                    ' these names can find no node.
                    If sAppName = "DraleZa" Then
                        nChild = .Nodes.Add("nM2MRes", DISPLAYTEXT("M2MRes"))
                        With nChild
                            .Tag = .Name
                            .ImageIndex = 11
                        End With
                    End If
                    nChild = .Nodes.Add("nOutline", DISPLAYTEXT("Outline"))
                    With nChild
                        .Tag = .Name
                        .SelectedImageIndex = 12
                        .ImageIndex = 12
                    End With
                    If sAppName = "DraleZa" Then
                        nChild = .Nodes.Add("nPartQC", DISPLAYTEXT("PartQuesComm"))
                        With nChild
                            .Tag = .Name
                            .ImageIndex = 11
                        End With
                    End If
                    nChild = .Nodes.Add("nRespDataExp", DISPLAYTEXT("RespDataExp"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                    If sAppName = "DraleZa" Then
                        nChild = .Nodes.Add("nRankSum", DISPLAYTEXT("RankSum"))
                        With nChild
                            .Tag = .Name
                            .ImageIndex = 11
                        End With
                    End If
                    nChild = .Nodes.Add("nResGrp", DISPLAYTEXT("ResByGrp"))
                    With nChild
                        .Tag = .Name
                        .ImageIndex = 11
                    End With
                End With
            End With
        End With

    End Sub


    ''' <summary>
    ''' Rebuilds mnuItemSelNewSess with one entry per row of the visible session list: BackupView
    ''' when optBackup is checked, SessionView otherwise. DropDown.Items and DropDownItems are the
    ''' same collection, so the clear empties exactly what the loop later fills.
    ''' </summary>
    Public Sub FillSessionsDropDown()

        Dim iLoop As Integer

        Dim sessMenuItem As New ToolStripMenuItem()
        Dim itmSeparator As New ToolStripSeparator()
        Dim refsessView As ListView

        If optBackup.Checked Then
            refsessView = BackupView
        Else
            refsessView = SessionView
        End If

        With mnuItemSelNewSess
            .DropDown.Items.Clear()

            For iLoop = 0 To refsessView.Items.Count - 1

                sessMenuItem = New ToolStripMenuItem()
                sessMenuItem.Text = refsessView.Items(iLoop).Text

                ' Cuts from the last dot, so "Quiz.tpz" becomes "Quiz"; any text that contains
                ' ".tpz" loses its final extension, whatever that extension is.
                If sessMenuItem.Text.Contains(".tpz") Then
                    sessMenuItem.Text = sessMenuItem.Text.Remove(refsessView.Items(iLoop).Text.LastIndexOf("."))
                End If
                sessMenuItem.Name = sessMenuItem.Text
                ' The tag holds the row index, so a clicked entry can be mapped back to its row in
                ' the list it came from.
                sessMenuItem.Tag = iLoop
                sessMenuItem.ToolTipText = DISPLAYTEXT("mnuItemSelAnotherSessToolTipTxt")
                ' The red marking depends on this entry's name matching the current-session label
                ' and on the text of the first row, not of this entry, having no colon.
                If (sessMenuItem.Name = DISPLAYTEXT("CurSess")) And (refsessView.Items(0).SubItems.Item(0).Text.Contains(":") = False) Then
                    sessMenuItem.ForeColor = Color.Red
                End If

                ' When several rows are selected, the last one sets m_iSelectedSessionIndex; with
                ' none selected the field keeps its previous value.
                If refsessView.Items(iLoop).Selected Then
                    sessMenuItem.Font = DropDownItemSelectedFont
                    m_iSelectedSessionIndex = iLoop
                End If


                .DropDownItems.Add(sessMenuItem)

            Next

        End With

    End Sub


    ''' <summary>
    ''' Checking or clearing one of the seven group nodes copies that state to all of its reports.
    ''' </summary>
    Private Sub ReportTree_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ReportTree.AfterCheck

        If e.Node.Name = "nResQuesReps" OrElse _
            e.Node.Name = "nPartResReps" OrElse _
            e.Node.Name = "nResPartReps" OrElse _
            e.Node.Name = "nDemoReps" OrElse _
            e.Node.Name = "nPListReps" OrElse _
            e.Node.Name = "nOtherReps" OrElse _
            e.Node.Name = "nStdReps" Then

            Dim nChild As TreeNode

            If e.Node.Checked = True Then

                For Each nChild In e.Node.Nodes
                    ' Setting Checked from code raises AfterCheck again for each child. Child
                    ' names are not in the group list, so those nested calls only run
                    ' ChkInsertPageBreaks and Refresh before this call finishes.
                    nChild.Checked = True
                Next

            Else

                For Each nChild In e.Node.Nodes
                    nChild.Checked = False
                Next
            End If

        End If

        ' Runs on every check change, group or leaf, so for a group with three reports it runs
        ' once for each report and then once more for the group.
        ChkInsertPageBreaks()
        ReportTree.Refresh()

    End Sub


End Class
