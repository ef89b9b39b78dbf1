' Backs several tabs of the main form: an export-details grid, saving export settings to an XML
' scheme file, checks on the score-scale boxes, and session actions (load, delete, generate
' report, send, extract XML). The export preview reads participant data from m_tCurPartList and
' the checked items in PartView. The scheme writer turns m_tExport, m_tScale and the state of the
' option buttons into attributes and elements. The session handlers choose SessionView or
' BackupView by optSessions, and most of them return early while m_bOnHold is set. Deletion uses
' m_bInDelete to refuse a second delete while one is still running.
#Region "Imports"

Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Environment
Imports System.Threading
Imports System.Xml
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word
Imports MSO = Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports ChilkatDotNet

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "Export Details Tab"

    ''' <summary>
    ''' Rebuilds IndView as a grid with one column per checked PartView item and one row per
    ''' participant, walking every location in turn. It needs m_tCurPartList to be loaded and ends
    ''' with the grid shown again and the cursor restored.
    ''' </summary>
    Private Sub RefreshExportPartInfo()


        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor


        ' The grid is hidden while it is refilled and shown again at the end. Columns are cleared
        ' as well as items, because the set of checked fields may have changed since the last
        ' refresh.
        Me.IndView.Visible = False
        Me.IndView.Items.Clear()
        Me.IndView.Columns.Clear()

        Dim i, j, iCount, ColCount As Integer
        Dim iCols() As Integer


        ' The first pass adds a 120-pixel column for each checked item, in PartView order. The
        ' second pass must visit the checked items in that same order so that each cell lands
        ' under the right header.
        ColCount = 0
        For j = 0 To PartView.Items.Count - 1
            If PartView.Items(j).Checked Then
                ReDim Preserve iCols(ColCount)
                iCols(ColCount) = Val(PartView.Items(j).Tag)

                Me.IndView.Columns.Add(Me.PartView.Items(j).Text, 120, HorizontalAlignment.Left)
                ColCount += 1
            End If
        Next j

        ' With nothing checked the grid stays empty, because no rows are added.
        If ColCount > 0 Then
            ' j0 is a running row number across all locations, while j restarts at each location.
            ' For example, if location 0 has 3 participants they fill rows 0 to 2, and the first
            ' participant of location 1 goes to row 3.
            Dim j0 As Integer = 0

            For i = 0 To UBound(m_tCurPartList.Location)
                For j = 0 To UBound(m_tCurPartList.Location(i).Participant)
                    ' ColCount is reused here as the cell position within the current row. The
                    ' first checked field creates the row with Items.Add, and each later field
                    ' appends a subitem to that row.
                    ColCount = 0
                    For h = 0 To Me.PartView.Items.Count - 1
                        If Me.PartView.Items(h).Checked = True Then
                            Dim sValue As String = ""
                            'If you change this update extractreportdata
                            Select Case Me.PartView.Items(h).Text
                                ' Three display names map to fixed members: the location index,
                                ' the unit ID and the ID. Any other name is looked up in
                                ' HeaderNameHash, which gives the position of that field in the
                                ' participant's Pfields.
                                Case LanguageInitialization.DISPLAYTEXT.Item("Loc").ToString
                                    sValue = m_tCurPartList.LocIndex(i)
                                Case LanguageInitialization.DISPLAYTEXT.Item("Dev#").ToString
                                    sValue = m_tCurPartList.Location(i).Participant(j).UnitID
                                Case LanguageInitialization.DISPLAYTEXT.Item("DevID").ToString
                                    sValue = m_tCurPartList.Location(i).Participant(j).ID
                                Case Else
                                    sValue = m_tCurPartList.Location(i).Participant(j).Pfields(m_tCurPartList.HeaderNameHash(Me.PartView.Items(h).Text))
                            End Select
                            If ColCount = 0 Then
                                Me.IndView.Items.Add(sValue)
                            Else
                                Me.IndView.Items(j0).SubItems.Add(sValue)
                            End If

                            ColCount += 1
                        End If
                    Next
                    j0 += 1
                Next
            Next

        End If

        Me.IndView.Refresh()

        System.Windows.Forms.Cursor.Current = Cursors.Default
        Me.IndView.Visible = True
    End Sub

    Private Sub PartListRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PartListRefresh.Click

        Call RefreshExportPartInfo()

    End Sub

    ''' <summary>
    ''' CheckedChanged is raised when an option is cleared as well as when it is set, so both
    ''' orientation handlers run on a switch. Each calls FillResults and then writes its own fixed
    ''' value to HorizontalResults.
    ''' </summary>
    Private Sub optHorizontal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optHorizontal.CheckedChanged

        FillResults()
        m_tExport.HorizontalResults = True

    End Sub

    Private Sub optVertical_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optVertical.CheckedChanged

        FillResults()
        m_tExport.HorizontalResults = False

    End Sub

    ''' <summary>
    ''' Writes the current export settings to a .tpx XML file. The dialog opens in My
    ''' Documents\DraleZa\Export Schemes, and that folder is created first if it is missing.
    ''' </summary>
    Sub SaveScheme()

        Me.SaveFileDialog1.Title = LanguageInitialization.DISPLAYTEXT.Item("SvSchemeExp")
        Me.SaveFileDialog1.DefaultExt = ".tpx"
        Me.SaveFileDialog1.Filter = LanguageInitialization.DISPLAYTEXT.Item("SvSchemeXML") & " (*.tpx)|*.tpx"
        Me.SaveFileDialog1.FilterIndex = 0
        Me.SaveFileDialog1.FileName = ""
        If Directory.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\DraleZa\Export Schemes") = False Then
            Directory.CreateDirectory(System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\DraleZa\Export Schemes")
        End If
        Me.SaveFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\DraleZa\Export Schemes"

        Dim DR As DialogResult = Me.SaveFileDialog1.ShowDialog()
        If DR = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        ' An existing file of the chosen name is deleted before writing. DoEvents runs, and then
        ' the file is checked again. If the file is still there, the user is warned and nothing is
        ' written.
        Dim FName As String = Me.SaveFileDialog1.FileName
        If File.Exists(FName) Then
            File.Delete(FName)
            System.Windows.Forms.Application.DoEvents()
            If File.Exists(FName) Then
                MessageBox.Show(LanguageInitialization.DISPLAYTEXT.Item("SvSchemeProb"), LanguageInitialization.DISPLAYTEXT.Item("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

        Dim i As Integer
        Dim doc As XmlDocument
        Dim elem, ep, eh As XmlElement
        Dim txtWriter As XmlTextWriter
        Dim TempStr As String

        doc = New XmlDocument
        doc.PreserveWhitespace = False

        ' The root element is exportscheme. Each on/off export option is stored on it as an
        ' attribute holding "1" or "0".
        elem = doc.CreateElement("exportscheme")

        If m_tExport.Questions Then
            TempStr = "1"
        Else
            TempStr = "0"
        End If
        elem.SetAttribute("questions", TempStr)

        If m_tExport.Participants Then
            TempStr = "1"
        Else
            TempStr = "0"
        End If
        elem.SetAttribute("participants", TempStr)

        If m_tExport.Responses Then
            TempStr = "1"
        Else
            TempStr = "0"
        End If
        elem.SetAttribute("responses", TempStr)

        If m_tExport.Scores Then
            TempStr = "1"
        Else
            TempStr = "0"
        End If
        elem.SetAttribute("scores", TempStr)

        ' showanswers packs two flags into one code. "2" means answers are not shown at all.
        ' Otherwise "1" means only correct answers and "0" means all answers. For example,
        ' ShowAnswers = True with JustCorrect = False gives "0".
        If m_tExport.ShowAnswers Then
            If m_tExport.JustCorrect Then
                TempStr = "1"
            Else
                TempStr = "0"
            End If

        Else
            TempStr = "2"
        End If
        elem.SetAttribute("showanswers", TempStr)

        If m_tExport.HorizontalResults Then
            TempStr = "1"
        Else
            TempStr = "0"
        End If
        elem.SetAttribute("horizontal", TempStr)

        'for the participant header info
        ep = doc.CreateElement("participantinfo")
        ' participantinfo gets one header per checked PartView item, in list order. When the
        ' item's text is a key in m_oHeaderFieldDefs, the header has field="true" and holds the
        ' mapped value. Otherwise it has field="false" and holds the display text itself.
        elem.AppendChild(ep)
        TempStr = ""
        For i = 0 To PartView.Items.Count - 1
            If Me.PartView.Items(i).Checked Then

                eh = doc.CreateElement("header")
                If m_oHeaderFieldDefs.Contains(PartView.Items(i).Text) Then
                    eh.SetAttribute("field", "true")
                    eh.InnerText = CStr(m_oHeaderFieldDefs.Item(PartView.Items(i).Text))
                Else
                    eh.SetAttribute("field", "false")
                    eh.InnerText = Me.PartView.Items(i).Text
                End If
                ep.AppendChild(eh)

            End If
        Next i
        If VB.Len(TempStr) > 0 Then
            TempStr = TempStr.Substring(0, VB.Len(TempStr) - 1)
        End If

        'for the data order info
        ep = doc.CreateElement("exportorder")
        ' exportorder records every DataView item with its list Index, so the order can be rebuilt
        ' later. Items with a numeric Tag go through the same header-field lookup as above. Any
        ' other item stores its Tag text, marked as field="false".
        elem.AppendChild(ep)
        TempStr = ""
        For i = 0 To DataView.Items.Count - 1
            If VB.IsNumeric(DataView.Items(i).Tag) Then
                eh = doc.CreateElement("header")
                If m_oHeaderFieldDefs.Contains(DataView.Items(i).Text) Then
                    eh.SetAttribute("field", "true")
                    eh.SetAttribute("index", DataView.Items(i).Index)
                    eh.InnerText = CStr(m_oHeaderFieldDefs.Item(DataView.Items(i).Text))
                Else
                    eh.SetAttribute("field", "false")
                    eh.SetAttribute("index", DataView.Items(i).Index)
                    eh.InnerText = Me.DataView.Items(i).Text
                End If
                ep.AppendChild(eh)
            Else
                eh = doc.CreateElement("header")
                eh.SetAttribute("field", "false")
                eh.SetAttribute("index", DataView.Items(i).Index)
                eh.InnerText = DataView.Items(i).Tag
                ep.AppendChild(eh)
            End If

        Next i
        If VB.Len(TempStr) > 0 Then
            TempStr = TempStr.Substring(0, VB.Len(TempStr) - 1)
        End If

        ' delimiter-fixed holds the number of the checked option, taken from the delimiter group
        ' when DelimiterFormat is set and from the fixed-width group otherwise. The text is empty
        ' if no option in that group is checked.
        ep = doc.CreateElement("delimiter-fixed")
        TempStr = ""

        If m_tExport.DelimiterFormat Then
            If Me.optDelimiter0.Checked Then
                TempStr = "0"
            End If
            If Me.optDelimiter1.Checked Then
                TempStr = "1"
            End If
            If Me.optDelimiter2.Checked Then
                TempStr = "2"
            End If
            If Me.optDelimiter3.Checked Then
                TempStr = "3"
            End If
            If Me.optDelimiter4.Checked Then
                TempStr = "4"
            End If
        Else
            If Me.optFixed0.Checked Then
                TempStr = "0"
            End If
            If Me.optFixed1.Checked Then
                TempStr = "1"
            End If
            If Me.optFixed2.Checked Then
                TempStr = "2"
            End If
            If Me.optFixed3.Checked Then
                TempStr = "3"
            End If
            If Me.optFixed4.Checked Then
                TempStr = "4"
            End If
        End If
        ep.InnerText = TempStr
        ' The delimiter character and the delimiterformat flag are saved next to the number, which
        ' tells a reader which of the two option groups the number refers to.
        ep.SetAttribute("delimiter", m_tExport.Delimiter)

        TempStr = ""
        If m_tExport.DelimiterFormat Then
            TempStr = "1"
        Else
            TempStr = "0"
        End If
        ep.SetAttribute("delimiterformat", TempStr)
        elem.AppendChild(ep)

        ' join follows the same pattern for the optJoin options and also stores the join delimiter
        ' as an attribute.
        ep = doc.CreateElement("join")
        TempStr = ""
        If Me.optJoin0.Checked Then
            TempStr = "0"
        End If
        If Me.optJoin1.Checked Then
            TempStr = "1"
        End If
        If Me.optJoin2.Checked Then
            TempStr = "2"
        End If
        If Me.optJoin3.Checked Then
            TempStr = "3"
        End If
        If Me.optJoin4.Checked Then
            TempStr = "4"
        End If
        ep.InnerText = TempStr
        ep.SetAttribute("joindelimiter", m_tExport.JoinDelimiter)
        elem.AppendChild(ep)

        ep = doc.CreateElement("qualifier")
        ep.InnerText = m_tExport.Qualifier
        elem.AppendChild(ep)

        ' scoreformat holds the score format as text. The scale boundaries from m_tScale are
        ' stored as attributes, from the low bound of each band up to Max. calctype and totpoints
        ' are put on the root element.
        ep = doc.CreateElement("scoreformat")
        ep.InnerText = CStr(m_tExport.ScoreFormat)
        ep.SetAttribute("alow", CStr(m_tScale.ALow))
        ep.SetAttribute("blow", CStr(m_tScale.BLow))
        ep.SetAttribute("clow", CStr(m_tScale.CLow))
        ep.SetAttribute("dlow", CStr(m_tScale.DLow))
        ep.SetAttribute("max", CStr(m_tScale.Max))
        elem.AppendChild(ep)

        elem.SetAttribute("calctype", CStr(m_tExport.CalculateType))
        elem.SetAttribute("totpoints", CStr(m_tScale.TotalPoints))

        doc.AppendChild(elem)

        ' Passing Nothing as the encoding makes XmlTextWriter write UTF-8. Formatting.None writes
        ' the document without indentation.
        txtWriter = New XmlTextWriter(FName, Nothing)

        txtWriter.Formatting = Formatting.None

        doc.Save(txtWriter)
        txtWriter.WriteEndDocument()
        ' Closing the writer releases the file handle before the confirmation message appears.
        txtWriter.Close()

        txtWriter = Nothing

        ReleaseCOMObjects(elem)
        ReleaseCOMObjects(ep)
        ReleaseCOMObjects(eh)
        ReleaseCOMObjects(doc)

        elem = Nothing
        ep = Nothing
        eh = Nothing
        doc = Nothing

        MessageBox.Show(LanguageInitialization.DISPLAYTEXT.Item("SvSchemeSvd"), LanguageInitialization.DISPLAYTEXT.Item("TP-Reps"))

    End Sub

    ''' <summary>
    ''' Dispatches on the clicked button's Tag string. A button with any other tag does nothing.
    ''' </summary>
    Private Sub ToolBar4_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar4.ButtonClick

        Dim stag As String
        stag = e.Button.Tag.ToString

        Select Case stag
            Case "Save Export"
                Call SaveExport()
            Case "Save"
                Call SaveScheme()
        End Select

    End Sub

#Region "Score Fields"

    ' Score Text Changes

    Private Sub txtScale5_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScale5.Leave

        ' txtScale5 is the top bound and only has to be above txtScale4. If it is not a number, or
        ' not greater than txtScale4, it becomes txtScale4 + 1. For example, txtScale4 = 80 with
        ' 70 typed gives 81.
        If txtScale4.Text <> "" And txtScale4.Text <> "" Then
            If Not VB.IsNumeric(txtScale5.Text) Then
                txtScale5.Text = Val(txtScale4.Text) + 1
            End If
            If Val(txtScale5.Text) <= Val(txtScale4.Text) Then
                txtScale5.Text = Val(txtScale4.Text) + 1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each middle box is forced to lie strictly between its neighbours: first it is capped at the
    ''' upper neighbour minus 1, then raised to at least the lower neighbour plus 1. Text that is
    ''' not a number starts as the lower neighbour plus 1.
    ''' </summary>
    Private Sub txtScale4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScale4.Leave

        If txtScale5.Text <> "" And txtScale5.Text <> "" Then
            If Not VB.IsNumeric(txtScale4.Text) Then
                txtScale4.Text = Val(txtScale3.Text) + 1
            End If
            If Val(txtScale4.Text) >= Val(txtScale5.Text) Then
                txtScale4.Text = Val(txtScale5.Text) - 1
            End If
            If Val(txtScale4.Text) <= Val(txtScale3.Text) Then
                txtScale4.Text = Val(txtScale3.Text) + 1
            End If
        End If

    End Sub

    Private Sub txtScale3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScale3.Leave

        If txtScale4.Text <> "" And txtScale4.Text <> "" Then
            If Not VB.IsNumeric(txtScale3.Text) Then
                txtScale3.Text = Val(txtScale2.Text) + 1
            End If
            ' Example: with txtScale2 = 40 and txtScale4 = 60, typing 75 gives 59 and typing "abc"
            ' gives 41. Because the lower-bound check runs last, neighbours 40 and 41 leave this
            ' box at 41, equal to the upper neighbour.
            If Val(txtScale3.Text) >= Val(txtScale4.Text) Then
                txtScale3.Text = Val(txtScale4.Text) - 1
            End If
            If Val(txtScale3.Text) <= Val(txtScale2.Text) Then
                txtScale3.Text = Val(txtScale2.Text) + 1
            End If
        End If

    End Sub

    Private Sub txtScale2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScale2.Leave

        If txtScale3.Text <> "" And txtScale3.Text <> "" Then
            If Not VB.IsNumeric(txtScale2.Text) Then
                txtScale2.Text = Val(txtScale1.Text) + 1
            End If
            If Val(txtScale2.Text) >= Val(txtScale3.Text) Then
                txtScale2.Text = Val(txtScale3.Text) - 1
            End If
            If Val(txtScale2.Text) <= Val(txtScale1.Text) Then
                txtScale2.Text = Val(txtScale1.Text) + 1
            End If
        End If

    End Sub

    Private Sub txtScale1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScale1.Leave

        If txtScale2.Text <> "" And txtScale2.Text <> "" Then
            ' Unlike the other middle boxes, text that is not a number here falls back to the
            ' upper neighbour, txtScale2 - 1. The two range checks then apply as usual.
            If Not VB.IsNumeric(txtScale1.Text) Then
                txtScale1.Text = Val(txtScale2.Text) - 1
            End If
            If Val(txtScale1.Text) >= Val(txtScale2.Text) Then
                txtScale1.Text = Val(txtScale2.Text) - 1
            End If
            If Val(txtScale1.Text) <= Val(txtScale0.Text) Then
                txtScale1.Text = Val(txtScale0.Text) + 1
            End If
        End If

    End Sub

    ''' <summary>
    ''' The bottom bound only has to stay below txtScale1. Text that is not a number resets it to 0
    ''' before that check, so an entry of "x" with txtScale1 = 0 ends as -1.
    ''' </summary>
    Private Sub txtScale0_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScale0.Leave

        If txtScale1.Text <> "" And txtScale1.Text <> "" Then
            If Not VB.IsNumeric(txtScale0.Text) Then
                txtScale0.Text = 0
            End If
            If Val(txtScale0.Text) >= Val(txtScale1.Text) Then
                txtScale0.Text = Val(txtScale1.Text) - 1
            End If
        End If

    End Sub

#End Region

#End Region

#Region "Session Tab"

    Private Sub ToolBar5_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar5.ButtonClick

        ' Dispatches by the button's position in the toolbar. Button 0 loads a session after a 200
        ' ms pause. Button 1 deletes the selected sessions, but not while m_bOnHold is set.
        Select Case ToolBar5.Buttons.IndexOf(e.Button)
            Case 0
                System.Threading.Thread.Sleep(200)
                LoadSession()
            Case 1 'delete session button
                If m_bOnHold Then
                    Exit Sub
                End If
                DeleteSession()
        End Select

    End Sub

    ''' <summary>
    ''' Moves the selected session files to the recycle bin and then refills the lists. The folder
    ''' is the Sessions directory under m_sMyDocs, or its Backup subfolder when the backup list is
    ''' showing.
    ''' </summary>
    Sub DeleteSession()

        Dim lv As System.Windows.Forms.ListView
        Dim i As Integer
        Dim lvSess As String
        Dim sdir As String

        If optSessions.Checked Then
            lv = Me.SessionView
            sdir = m_sMyDocs & "\Sessions"
        Else
            lv = Me.BackupView
            sdir = m_sMyDocs & "\Sessions\Backup"
        End If

        ' DoEvents processes pending window messages, and then the UI thread is blocked for 200 ms
        ' before the selection is read.
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(200)

        If lv.SelectedItems.Count = 0 Then
            MsgBox(LanguageInitialization.DISPLAYTEXT.Item("DelSessNoSess"))
            Exit Sub
        End If

        If lv.SelectedItems Is Nothing Then Exit Sub

        ' m_bInDelete is set just before the files are removed and cleared only after the lists
        ' are refilled. A second delete request that arrives during the DoEvents call gets a beep
        ' and does nothing.
        If m_bInDelete Then
            Beep()
            Exit Sub
        End If

        If MsgBox(LanguageInitialization.DISPLAYTEXT.Item("DelSessRUSure"), MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        m_bInDelete = True

        ' The text of each selected item is a file name in sdir. Names with no matching file are
        ' skipped without a message.
        For i = 0 To lv.SelectedItems.Count - 1
            lvSess = lv.SelectedItems(i).Text
            If File.Exists(sdir & "\" & lvSess) Then
                Recycle(sdir & "\" & lvSess)
            End If
        Next i

        System.Windows.Forms.Application.DoEvents()

        ' FillSessions(False) reloads the lists so that deleted entries disappear.
        FillSessions(False)

        m_bInDelete = False

    End Sub

    ''' <summary>
    ''' Maps positions 1 to 5 onto the scale fields, from DLow up to Max. Any other index, including
    ''' 0, changes nothing.
    ''' </summary>
    Sub UpdateScale(ByVal Index As Integer, ByVal Value As Integer)
        Select Case Index
            Case 1
                m_tScale.DLow = Value
            Case 2
                m_tScale.CLow = Value
            Case 3
                m_tScale.BLow = Value
            Case 4
                m_tScale.ALow = Value
            Case 5
                m_tScale.Max = Value
        End Select

    End Sub

#Region "Score Calculations"

    ''' <summary>
    ''' The total-points box can be edited only under the PVALS calculation. Choosing CI disables
    ''' it, and choosing PVALS enables it and moves focus there.
    ''' </summary>
    Private Sub optCI_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCI.CheckedChanged
        Me.txtTotpoints.Enabled = False
        m_tExport.CalculateType = CalculateScore.CI
    End Sub

    Private Sub optPVALS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optPVALS.CheckedChanged
        m_tExport.CalculateType = CalculateScore.PVALS
        Me.txtTotpoints.Enabled = True
        Me.txtTotpoints.Focus()
    End Sub

#End Region

    ''' <summary>
    ''' Text that is not numeric is reduced to its digit characters, so "12a5" becomes "125", "-5x"
    ''' becomes "5" and "abc" becomes "0". Setting Text raises this event again. On that second run
    ''' the text is numeric, so only TotalPoints is updated.
    ''' </summary>
    Private Sub txtTotpoints_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTotpoints.TextChanged
        Dim i As Integer
        Dim sval, schar As String
        sval = Me.txtTotpoints.Text
        If Not VB.IsNumeric(sval) Then
            For i = 1 To Len(sval)
                If VB.IsNumeric(Mid(sval, i, 1)) Then
                    schar += Mid(sval, i, 1)
                End If
            Next i
            If schar = "" Then
                Me.txtTotpoints.Text = "0"
            Else
                Me.txtTotpoints.Text = schar
            End If
        End If
        ' TotalPoints always takes the value shown in the box after the cleanup above.
        m_tScale.TotalPoints = Val(Me.txtTotpoints.Text)
    End Sub

    Private Sub BtnGenReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGenReport.Click

        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(200)

        ' The button does two jobs depending on its caption. Under the generate caption it starts
        ' a report. Under the cancel caption it sets the cancel flags and puts the controls back.
        Select Case Me.BtnGenReport.Text
            Case LanguageInitialization.DISPLAYTEXT.Item("BtnGenReport").ToString
                btnBack.Enabled = False

                '''' set up for a report bundle
                m_bBundleCancel = False

                ' If m_bOnHold is set, the method returns at this point, after Back has already
                ' been disabled and m_bBundleCancel cleared. InitValues runs before GenerateReport
                ' so that the report starts from fresh values.
                If m_bOnHold Then Exit Sub
                Call InitValues()

                GenerateReport(False, Nothing)
                ' end the report bundle'
            Case LanguageInitialization.DISPLAYTEXT.Item("btnCancel").ToString
                ' The cancel branch sets both cancel flags and restores the generate caption. The
                ' generate branch clears only m_bBundleCancel, so m_bCancelReport is not reset by
                ' this handler.
                Me.lblCurRep.Text = ""
                btnBack.Enabled = True
                m_bBundleCancel = True
                m_bCancelReport = True
                Me.BtnGenReport.Text = LanguageInitialization.DISPLAYTEXT.Item("BtnGenReport")
                Me.ReportTree.Enabled = True
                Me.ChkPrintPageBreaks.Enabled = True
        End Select

    End Sub

#End Region

#Region "Recipient Space"

    ''' <summary>
    ''' Sending needs a non-blank address (spaces are trimmed off) and at least one entry in
    ''' EmailSessionView. If either is missing, a message is shown and SendIt is not called.
    ''' </summary>
    Private Sub BtnSendFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSendFiles.Click

        ' check to see if send is set up
        If m_bOnHold Then Exit Sub

        Dim lv As System.Windows.Forms.ListView
        Dim sdir As String
        If optSessions.Checked Then
            lv = Me.SessionView
            sdir = m_sMyDocs & "\Sessions\"
        Else
            lv = Me.BackupView
            sdir = m_sMyDocs & "\Sessions\Backup\"
        End If

        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(200)

        If Trim(Me.TxtEmail.Text) = "" Then
            MsgBox(LanguageInitialization.DISPLAYTEXT.Item("BtnSndFilNoSpec"), MsgBoxStyle.OkOnly, LanguageInitialization.DISPLAYTEXT.Item("Turning"))
            Exit Sub
        End If

        ' make sure files are listed
        If Me.EmailSessionView.Items.Count = 0 Then
            MsgBox(LanguageInitialization.DISPLAYTEXT.Item("BtnSndFilNoSess"), MsgBoxStyle.OkOnly, LanguageInitialization.DISPLAYTEXT.Item("Turning"))
            Exit Sub
        End If

        SendIt()

    End Sub

#End Region

    ''' <summary>
    ''' Extraction needs at least one selected item in whichever list optSessions is showing.
    ''' Otherwise an information message is shown. ExportXMLData is then called with True.
    ''' </summary>
    Private Sub BtnExtractSessionXML_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnExtractSessionXML.Click

        'insure no operations at this time
        If m_bOnHold Then Exit Sub

        'IF user forgot to slelect a session, I want to let them know!
        Dim lv As System.Windows.Forms.ListView
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(200)
        If Me.optSessions.Checked Then
            lv = Me.SessionView
        Else
            lv = Me.BackupView
        End If
        If lv.SelectedItems.Count = 0 Then
            MessageBox.Show(LanguageInitialization.DISPLAYTEXT.Item("BtnExtractSessCont"), LanguageInitialization.DISPLAYTEXT.Item("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Let's add the extractxmldata functionality as standalone when button is pressed.
        ExportXMLData(True)

    End Sub

End Class
