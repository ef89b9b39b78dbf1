' Drives the report tree on the main form. Selecting a node shows a sample image and a
' description, double-clicking a report node generates that report, and menu items check, clear,
' collapse or expand the nodes. Picking a session from the drop-down selects it in the visible
' session list and stages its TPSession.xml in the Current Report folder. That file's application
' attribute then decides whether AddRemoveTreeNodes adds or removes four extra report nodes. The
' m_bIsTPSession flag records whether those nodes are present, and after each selection
' ChkInsertPageBreaks decides whether the page-break checkbox is shown.
#Region "Imports Statements"
Imports System.Xml
Imports System.IO
#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Declarations and Constructors"

    'Used to control fonts in session dropdown

#End Region

#Region "Report Tree Methods"

    ''' <summary>
    ''' Group nodes reset the picture to the box's InitialImage and blank the description. Report
    ''' nodes load a sample bitmap from resources and look up their text in DISPLAYTEXT by a fixed
    ''' key. A node name not listed leaves the previous image and text in place. Any exception
    ''' inside the Try is swallowed, so a selection never raises.
    ''' </summary>
    Private Sub ReportTree_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ReportTree.AfterSelect
        With Me.pbReportSample
            Try
                ' The size mode is set on every selection so each sample, whatever its dimensions,
                ' is stretched to fill the box.
                .SizeMode = PictureBoxSizeMode.StretchImage
                Select Case e.Node.Name
                    Case "nResQuesReps"
                        .Image = .InitialImage
                        Me.lblDescription.Text = ""
                    Case "nPartResReps"
                        .Image = .InitialImage
                        Me.lblDescription.Text = ""
                    Case "nResPartReps"
                        .Image = .InitialImage
                        Me.lblDescription.Text = ""
                    Case "nDemoReps"
                        .Image = .InitialImage
                        Me.lblDescription.Text = ""
                    Case "nPListReps"
                        .Image = .InitialImage
                        Me.lblDescription.Text = ""
                    Case "nOtherReps"
                        .Image = .InitialImage
                        Me.lblDescription.Text = ""
                    Case "nStdReps"
                        .Image = .InitialImage
                        Me.lblDescription.Text = ""
                    Case "nResQues"
                        .Image = My.Resources.ReportSamples.S3_RBQ
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("ResByQuesDesc"), String)
                    Case "nResQuesChart"
                        .Image = My.Resources.ReportSamples.S2_GRBQ
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("ResByQuesChartDesc"), String)
                    Case "nPartRes"
                        .Image = My.Resources.ReportSamples.S20_PR
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("PartResDesc"), String)
                    Case "nPartResC-I"
                        .Image = My.Resources.ReportSamples.S19_GPR
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("GradedPartResCorIncDesc"), String)
                    ' This node reuses the same sample image as the correct/incorrect report; only
                    ' the description key differs.
                    Case "nPartResPts"
                        .Image = My.Resources.ReportSamples.S19_GPR
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("GradedPartResPtValsDesc"), String)
                    Case "nResPart"
                        .Image = My.Resources.ReportSamples.S21_RBP
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("ResByPartDesc"), String)
                    Case "nResPartADet"
                        .Image = My.Resources.ReportSamples.S22_RBPAD
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("ResByPartDetDesc"), String)
                    Case "nResPartRDet"
                        .Image = My.Resources.ReportSamples.S23_RBPRD
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("ResByPartRespDetDesc"), String)
                    Case "nDemoComp"
                        .Image = My.Resources.ReportSamples.S14_DC
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("DemoCompDesc"), String)
                    Case "nGraphComp"
                        .Image = My.Resources.ReportSamples.S18_GC
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("GraphCompDesc"), String)
                    Case "nIndStds"
                        .Image = My.Resources.ReportSamples.S7_IS
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("IndivStdsDesc"), String)
                    Case "nGrpStds"
                        .Image = My.Resources.ReportSamples.S6_GS
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("GrpStdsDesc"), String)
                    Case "nOAllStds"
                        .Image = My.Resources.ReportSamples.S8_OS
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("OverallStdsDesc"), String)
                    Case "nPListXL"
                        .Image = My.Resources.ReportSamples.S4_EPL
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("PartListEDesc"), String)
                    Case "nPListWord"
                        .Image = My.Resources.ReportSamples.S5_WPL
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("PartListWDesc"), String)
                    Case "nRespDataExp"
                        .Image = My.Resources.ReportSamples.S15_RDE
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("RespDataExpDesc"), String)
                    Case "nM2MRes"
                        .Image = My.Resources.ReportSamples.S11_M2MR
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("M2MResDesc"), String)
                    Case "nOutline"
                        .Image = My.Resources.ReportSamples.S12_WO
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("OutlineDesc"), String)
                    Case "nRankSum"
                        .Image = My.Resources.ReportSamples.S16_RS
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("RankSumDesc"), String)
                    Case "nPartQC"
                        .Image = My.Resources.ReportSamples.S13_PQC
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("PartQuesCommDesc"), String)
                    Case "nIndScor"
                        .Image = My.Resources.ReportSamples.S10_IScore
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("IndivScoringDesc"), String)
                    Case "nResGrp"
                        .Image = My.Resources.ReportSamples.S17_RBG
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("ResByGrpDesc"), String)
                    Case "nAttend"
                        .Image = My.Resources.ReportSamples.S9_TAS
                        Me.lblDescription.Text = CType(DISPLAYTEXT.Item("AttendanceDesc"), String)
                End Select
            Catch ex As System.Exception
            End Try
        End With
        ' This call sits outside the Try, so checkbox visibility is recomputed even when the image
        ' or text lookup failed.
        ChkInsertPageBreaks()
    End Sub

    ''' <summary>
    ''' Shows ChkPrintPageBreaks when nGraphComp is checked, or when any listed report node is
    ''' checked or selected; otherwise it hides it. Every matching ElseIf branch is empty, so
    ''' control falls out of the If to the True assignment. For example, if nGraphComp is unchecked
    ''' but nIndStds is selected, the empty branch runs and bTemp becomes True.
    ''' </summary>
    Private Sub ChkInsertPageBreaks()
        Dim bTemp As Boolean
        Try
            If Not Me.ReportTree.Nodes.Item("nDemoReps").Nodes.Item("nGraphComp").Checked Then
                If Me.ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPart").Checked Then
                ElseIf Me.ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPartADet").Checked Then
                ElseIf Me.ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPartRDet").Checked Then
                ElseIf Me.ReportTree.Nodes.Item("nStdReps").Nodes.Item("nIndStds").Checked Then
                ElseIf Me.ReportTree.Nodes.Item("nOtherReps").Nodes.Item("nIndScor").Checked Then
                ElseIf Me.ReportTree.Nodes.Item("nDemoReps").Nodes.Item("nGraphComp").IsSelected Then
                ElseIf Me.ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPart").IsSelected Then
                ElseIf Me.ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPartADet").IsSelected Then
                ElseIf Me.ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPartRDet").IsSelected Then
                ElseIf Me.ReportTree.Nodes.Item("nStdReps").Nodes.Item("nIndStds").IsSelected Then
                ElseIf Me.ReportTree.Nodes.Item("nResPartReps").Nodes.Item("nResPartRDet").IsSelected Then
                ElseIf Me.ReportTree.Nodes.Item("nStdReps").Nodes.Item("nIndStds").IsSelected Then
                Else
                    ' Reached only when nothing matched; the GoTo skips the True assignment so
                    ' False is what gets applied.
                    bTemp = False
                    GoTo Finished
                End If
            End If
            bTemp = True
Finished:
            Me.ChkPrintPageBreaks.Visible = bTemp
        Catch
            ' A lookup by key returns Nothing when a node is absent, and the resulting exception
            ' lands here. Visibility is then left as it was.
            Exit Sub
        End Try
    End Sub
    'Double-clicking a node actually generates the report
    Private Sub ReportTree_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles ReportTree.NodeMouseDoubleClick
        ' Group nodes are excluded, so double-clicking a category only expands or collapses it and
        ' never starts generation.
        If e.Node.Name <> "nResQuesReps" _
            AndAlso e.Node.Name <> "nPartResReps" _
            AndAlso e.Node.Name <> "nResPartReps" _
            AndAlso e.Node.Name <> "nDemoReps" _
            AndAlso e.Node.Name <> "nPListReps" _
            AndAlso e.Node.Name <> "nOtherReps" _
            AndAlso e.Node.Name <> "nStdReps" Then


            ' Values are initialised before the report is built from the double-clicked node.
            InitValues()
            GenerateReport(True, e.Node)
        End If
    End Sub

    Private Sub mnuItemChkAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemChkAll.Click
        ' The report nodes are set too: Mono raises no AfterCheck for a group already in that state.
        For Each act As TreeNode In ReportTree.Nodes
            act.Checked = True
            For Each nChild As TreeNode In act.Nodes
                nChild.Checked = True
            Next
        Next
    End Sub
    ''' <summary>
    ''' Both levels are cleared, mirroring the check-all handler, so no report node stays checked
    ''' under an unchecked group. Only two levels are walked.
    ''' </summary>
    Private Sub mnuItemClrChks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemClrChks.Click
        For Each act As TreeNode In ReportTree.Nodes
            act.Checked = False
            For Each nChild As TreeNode In act.Nodes
                nChild.Checked = False
            Next
        Next
    End Sub

    Private Sub mnuItemCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemCollapseAll.Click
        ' Collapses every node, including the groups, so only the top-level categories remain
        ' visible.
        ReportTree.CollapseAll()
    End Sub
    Private Sub mnuItemExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemExpandAll.Click
        Me.ReportTree.ExpandAll()
    End Sub
    ''' <summary>
    ''' Delegates to the button handler, so the menu item and the button share one generation path.
    ''' </summary>
    Private Sub GenerateReportsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemGenReps.Click
        BtnGenReport_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Adds four report nodes for a DraleZa session and removes them otherwise. The m_bIsTPSession
    ''' flag guards both paths, so repeated calls with the same argument do nothing and no node is
    ''' duplicated. Each insert looks up the index of an existing sibling and inserts at that index,
    ''' placing the new node just before it. For example, if nPartResPts is at index 1, nPartResC-I
    ''' is inserted at 1 and nPartResPts moves to 2. The anchor sibling must exist, because
    ''' IndexOfKey returns -1 for a missing key.
    ''' </summary>
    Private Sub AddRemoveTreeNodes(ByVal IsDraleZaSession As Boolean)

        Dim iInsertPrev As Integer
        Dim tnTemp As System.Windows.Forms.TreeNode
        Dim TheTree As System.Windows.Forms.TreeView
        TheTree = Me.ReportTree

        If IsDraleZaSession Then
            If m_bIsTPSession = False Then

                iInsertPrev = TheTree.Nodes.Item("nPartResReps").Nodes.IndexOfKey("nPartResPts")
                ' Image index 11 is used for both the normal and the selected state. The Tag is
                ' set equal to the Name, matching the naming used by the selection handlers.
                tnTemp = New System.Windows.Forms.TreeNode(CType(DISPLAYTEXT.Item("GradedPartResCorInc"), String), 11, 11)
                tnTemp.Name = "nPartResC-I"
                tnTemp.Tag = tnTemp.Name
                TheTree.Nodes.Item("nPartResReps").Nodes.Insert(iInsertPrev, tnTemp)
                iInsertPrev = TheTree.Nodes.Item("nOtherReps").Nodes.IndexOfKey("nOutline")
                tnTemp = New System.Windows.Forms.TreeNode(CType(DISPLAYTEXT.Item("M2MRes"), String), 11, 11)
                tnTemp.Name = "nM2MRes"
                tnTemp.Tag = tnTemp.Name
                TheTree.Nodes.Item("nOtherReps").Nodes.Insert(iInsertPrev, tnTemp)
                iInsertPrev = TheTree.Nodes.Item("nOtherReps").Nodes.IndexOfKey("nRespDataExp")
                tnTemp = New System.Windows.Forms.TreeNode(CType(DISPLAYTEXT.Item("PartQuesComm"), String), 11, 11)
                tnTemp.Name = "nPartQC"
                tnTemp.Tag = tnTemp.Name
                TheTree.Nodes.Item("nOtherReps").Nodes.Insert(iInsertPrev, tnTemp)
                iInsertPrev = TheTree.Nodes.Item("nOtherReps").Nodes.IndexOfKey("nResGrp")
                tnTemp = New System.Windows.Forms.TreeNode(CType(DISPLAYTEXT.Item("RankSum"), String), 11, 11)
                tnTemp.Name = "nRankSum"
                tnTemp.Tag = tnTemp.Name
                TheTree.Nodes.Item("nOtherReps").Nodes.Insert(iInsertPrev, tnTemp)
                ' The flag is set only after all four inserts, so the next call for a DraleZa
                ' session skips the block.
                Me.ReportTree.Refresh()
                m_bIsTPSession = True
            End If
        Else
            If m_bIsTPSession Then
                'Remove items from report tree
                ReportTree.Nodes.Item("nPartResReps").Nodes.RemoveByKey("nPartResC-I")
                ReportTree.Nodes.Item("nOtherReps").Nodes.RemoveByKey("nM2MRes")
                ReportTree.Nodes.Item("nOtherReps").Nodes.RemoveByKey("nPartQC")
                ReportTree.Nodes.Item("nOtherReps").Nodes.RemoveByKey("nRankSum")

                Me.ReportTree.Refresh()
                m_bIsTPSession = False
            End If
        End If
        TheTree = Nothing
        tnTemp = Nothing
    End Sub

    ''' <summary>
    ''' Marks the chosen session in the list and updates which menu item is in bold. It then stages
    ''' that session's XML in the Current Report folder and adjusts the report tree to the session's
    ''' application.
    ''' </summary>
    Public Sub mnuItemSelNewSess_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuItemSelNewSess.DropDownItemClicked
        Dim xDoc As XmlDocument
        Dim sApp As String
        Dim FromPath As String = USERAPPDATA & "\Current Report"
        xDoc = New XmlDocument()
        ' The session list that is shown: sessions or backups.
        Dim SessionView As ListView = IIf(optSessions.Checked, Me.SessionView, BackupView)

        'Setting up this way since I don't know what tag values each menu item will receive
        If e.ClickedItem.Name = DISPLAYTEXT.Item("CurSess") Then
            ' For the current-session entry, the first list item is selected only when its first
            ' column contains no colon.
            If SessionView.Items.Item(0).SubItems.Item(0).Text.Contains(":") = False Then
                SessionView.Items.Item(0).Selected = True
            End If
        Else
            ' Other menu items are named after their session file, so appending ".tpz" gives the
            ' list item's key.
            SessionView.Items.Item(e.ClickedItem.Name & ".tpz").Selected = True
        End If

        ' Tag holds the item's position in the drop-down, and that value is reused below as an
        ' index into DropDownItems. Reselecting the already chosen item skips the font and name
        ' updates.
        If e.ClickedItem.Tag <> m_iSelectedSessionIndex Then
            e.ClickedItem.Font = DropDownItemSelectedFont                                                    'Selects the new menu item
            Me.mnuItemSelNewSess.DropDownItems.Item(m_iSelectedSessionIndex).Font = DropDownItemRegularFont   'Deselects the previous menu item
            m_iSelectedSessionIndex = e.ClickedItem.Tag                                                          'Stores this menu item as the current selection
            ' The name is taken from the list selection made just above, not from the menu item
            ' text.
            m_sSessionName = SessionView.SelectedItems(0).Text    'Stores the session name
        End If

        ' The staging folder is emptied first so files from the previous session cannot be mixed
        ' with the new one.
        DeleteFiles(FromPath)

        If m_sSessionName = DISPLAYTEXT.Item("CurSess") Then
            ' File.Copy without overwrite throws if the target exists, so any leftover copy is
            ' deleted first.
            If File.Exists(FromPath & "\TPSession.xml") Then
                File.Delete(FromPath & "\TPSession.xml")
            End If
            File.Copy(USERAPPDATA & "\Current Session\TPSession.xml", FromPath & "\TPSession.xml")
        Else
            If optSessions.Checked Then
                ' Saved sessions and backups live in different folders under the documents path,
                ' chosen by the same option button that picked the list.
                UnZipFile(m_sMyDocs & "\Sessions\" & SessionView.SelectedItems(0).Text, FromPath)
            Else
                UnZipFile(m_sMyDocs & "\Sessions\Backup\" & SessionView.SelectedItems(0).Text, FromPath)
            End If
            ' Conversion runs on the unzipped files in place, before the XML is read below.
            If tpzNeedsConverted(FromPath) Then
                tpzConvert(FromPath)
            End If
        End If
        Try
            ' A load failure is shown to the user, but execution continues. The attribute lookup
            ' below then falls back to DraleZa.
            xDoc.Load(USERAPPDATA & "\Current Report\TPSession.xml")
        Catch ex As System.Exception
            MessageBox.Show(ex.ToString)
        End Try

        Try
            ' With no document, no session element or no application attribute, this throws and
            ' the session counts as DraleZa.
            sApp = xDoc.SelectSingleNode("session").Attributes.GetNamedItem("application").Value
        Catch ex As System.Exception
            sApp = "DraleZa"
        End Try
        ' An empty attribute is also treated as DraleZa, so the extra report nodes are added.
        If sApp = "" Then sApp = "DraleZa"

        ' Only an application value of exactly "DraleZa" (after the fallbacks) adds the extra
        ' nodes; any other value removes them.
        If sApp = "DraleZa" Then
            AddRemoveTreeNodes(True)
        Else
            AddRemoveTreeNodes(False)
        End If
        xDoc = Nothing
    End Sub
    Private Sub mnuItemRefreshpnlGenReps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemRefreshpnlGenReps.Click

        ' Resets the splitter to a fixed distance, restoring the report panel's layout.
        Me.SplitContainer1.SplitterDistance = 254
    End Sub

    Private Sub mnuItemSelNewSess_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuItemSelNewSess.DropDownOpened
        ' The drop-down is refilled only when its item count differs from the list's. A list that
        ' changed but kept the same count is not refilled. sender is accessed late-bound as the
        ' menu item.
        If sender.DropDownItems.Count <> SessionView.Items.Count Then
            FillSessionsDropDown()
        End If
    End Sub


#End Region
End Class
