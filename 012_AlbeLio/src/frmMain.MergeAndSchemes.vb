' Merges several per-session participant lists into one list with a single set of header columns,
' copies each session's PowerPoint deck into a shared master folder, and manages export schemes on
' the form. Session data sits in numbered folders under USERAPPDATA\Temp, one for each session
' from 1 to SessionCount. Export schemes are .tpx files in an Export Schemes folder under
' m_sMyDocs: LoadSchemes copies the picked files there through CopyScheme, and FillSchemes then
' rebuilds SchemeView from that folder. ChkUseSchemes switches the form between the scheme list
' and the QnAView category list, whose selection sets the m_tGoups flags.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Environment
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds MergedPList from scratch. Headers from all lists are combined into one set, every
    ''' source location is appended as a new merged location, and each participant's fields are
    ''' moved to the merged column of the same header name.
    ''' </summary>
    Public Function MergePlists(ByRef PartList() As ParticipantList, ByVal SessionCount As Long, ByVal Resps() As String, ByRef MergedPList As ParticipantList, ByRef PListHeaders() As String) As Boolean
        Const b_CntInQ As Integer = 0, IntInScol As Integer = 1, RepThresh As Integer = 2, ScoreMax As Integer = 3
        Const AvgResp As Integer = 4, RespType As Integer = 5, AvgScoreOffset As Integer = 4, RespTypeOffset As Integer = 5
        Dim HT As Date, bHASHT As Boolean, Exist As Boolean, ParCnt As Integer, sI As String, sIS As String
        Dim sRTPath As String, cnt As Integer, PparColl As Collection, aSR As Object, ParScoresPara As Boolean
        Dim NewIndex As Integer, PollReportFileVersion As Integer, j As Integer, TtlIncorrect As Long, NewHdr As Boolean
        Dim WhichHdr As Integer, PIndex As Integer, tHdr As Integer, TtlHdrs As Integer, TempPList As ParticipantList
        Dim sLoc As String, sTempPar As String()
        Dim i As Integer, Pindex2 As Integer, sPar As String, NewLocUnitId As Integer, LocIndex As Integer
        Dim UnitIdIndex As Integer, ClIdIndex As Integer, A As Integer, B As Integer, toCol As Integer
        Dim NewPIndex As Integer, OldPIndex As Integer, x As Integer, Sect As Integer, HdrIndex As Integer, UI As Integer
        Dim WhichScheme As Integer
        Dim sScheme, sTemppLists(32) As String, lTemppLists(32) As Long
        Dim ShortLoc As Integer, sNewPar As String, TmpNewPIn As Integer, TmpNewPar As String, EndChar As Integer
        Dim MergeXML As New Xml.XmlDocument
        Dim MergeNode As Xml.XmlNode, EchoNode As Xml.XmlNode
        Dim MergeRoot As Xml.XmlElement
        ' Loads each session's TPSession.xml into the same document, so each Load replaces the
        ' previous content. A failed load shows the exception text and the loop goes on to the
        ' next session.
        For WhichScheme = 1 To SessionCount
            Try
                MergeXML.Load(USERAPPDATA & "\Temp\" & WhichScheme & "\TPSession.xml")
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
            NewHdr = False
        Next
        MergedPList.Clear()
        MergedPList.Init()
        tHdr = 0
        NewLocUnitId = 0
        ' Lists are read from index 1 up to UBound, so PartList(0) never contributes to the merge.
        For WhichScheme = 1 To UBound(PartList) 'Loop through each participant list.

            ' Header names are combined in order of first appearance. HeaderNameHash maps a name
            ' to its merged column, and HeaderIndex and HeaderTypes stay parallel. Example: list 1
            ' has [ID, Name] and list 2 has [Name, Dept], giving ID=0, Name=1, Dept=2.
            For NewIndex = 0 To PartList(WhichScheme).HeaderIndex.Count - 1
                If Not MergedPList.HeaderNameHash.Contains(PartList(WhichScheme).HeaderIndex(NewIndex)) Then
                    MergedPList.HeaderNameHash.Add(PartList(WhichScheme).HeaderIndex(NewIndex), tHdr)
                    MergedPList.HeaderIndex.Add(PartList(WhichScheme).HeaderIndex(NewIndex))
                    MergedPList.HeaderTypes.Add(PartList(WhichScheme).HeaderTypes(NewIndex))
                    tHdr = tHdr + 1
                End If
            Next
            If Not PartList(WhichScheme).Location Is Nothing Then
                For NewIndex = 0 To UBound(PartList(WhichScheme).Location)
                    ' Both branches add a slot at NewLocUnitId. Locations from different lists are
                    ' never combined, even when their LocIndex values match.
                    If MergedPList.Location Is Nothing Then
                        ReDim Preserve MergedPList.LocIndex(NewLocUnitId)
                        ReDim Preserve MergedPList.Location(NewLocUnitId)

                        MergedPList.LocIndex(NewLocUnitId) = PartList(WhichScheme).LocIndex(NewIndex)
                        LocIndex = 0
                        NewLocUnitId += 1
                    Else
                        ReDim Preserve MergedPList.LocIndex(NewLocUnitId)
                        ReDim Preserve MergedPList.Location(NewLocUnitId)

                        MergedPList.LocIndex(NewLocUnitId) = PartList(WhichScheme).LocIndex(NewIndex)
                        LocIndex = NewLocUnitId
                        NewLocUnitId += 1
                    End If
                    ' Each source participant is appended to the merged location's Participant
                    ' array, which is created with one element when it is still Nothing.
                    For j = 0 To UBound(PartList(WhichScheme).Location(NewIndex).Participant)
                        If MergedPList.Location(LocIndex).Participant Is Nothing Then
                            ReDim Preserve MergedPList.Location(LocIndex).Participant(0)
                            ' Pfields starts with the source's size and grows below if a merged
                            ' column index lies past its end.
                            ReDim Preserve MergedPList.Location(LocIndex).Participant(0).Pfields(UBound(PartList(WhichScheme).Location(NewIndex).Participant(j).Pfields))
                            MergedPList.Location(LocIndex).Participant(0).ID = PartList(WhichScheme).Location(NewIndex).Participant(j).ID
                            MergedPList.Location(LocIndex).Participant(0).UnitID = PartList(WhichScheme).Location(NewIndex).Participant(j).UnitID
                            For HdrIndex = 0 To UBound(PartList(WhichScheme).Location(NewIndex).Participant(j).Pfields)
                                ' Assumes source Pfields are in the same order as that list's
                                ' HeaderIndex. Example: a list-2 field at position 1 (Dept) goes
                                ' to merged column 2. The array grows from UBound 1 to 2, and
                                ' column 0 keeps its default value.
                                NewPIndex = MergedPList.HeaderNameHash(PartList(WhichScheme).HeaderIndex(HdrIndex))
                                If UBound(MergedPList.Location(LocIndex).Participant(0).Pfields) < NewPIndex Then
                                    ReDim Preserve MergedPList.Location(LocIndex).Participant(0).Pfields(NewPIndex)
                                End If
                                MergedPList.Location(LocIndex).Participant(0).Pfields(NewPIndex) = PartList(WhichScheme).Location(NewIndex).Participant(j).Pfields(HdrIndex)
                            Next
                        Else
                            ReDim Preserve MergedPList.Location(LocIndex).Participant(UBound(MergedPList.Location(LocIndex).Participant) + 1)
                            UnitIdIndex = UBound(MergedPList.Location(LocIndex).Participant)
                            ReDim Preserve MergedPList.Location(LocIndex).Participant(UnitIdIndex).Pfields(UBound(PartList(WhichScheme).Location(NewIndex).Participant(j).Pfields))
                            MergedPList.Location(LocIndex).Participant(UnitIdIndex).ID = PartList(WhichScheme).Location(NewIndex).Participant(j).ID
                            MergedPList.Location(LocIndex).Participant(UnitIdIndex).UnitID = PartList(WhichScheme).Location(NewIndex).Participant(j).UnitID
                            For HdrIndex = 0 To UBound(PartList(WhichScheme).Location(NewIndex).Participant(j).Pfields)
                                NewPIndex = MergedPList.HeaderNameHash(PartList(WhichScheme).HeaderIndex(HdrIndex))
                                If UBound(MergedPList.Location(LocIndex).Participant(UnitIdIndex).Pfields) < NewPIndex Then
                                    ReDim Preserve MergedPList.Location(LocIndex).Participant(UnitIdIndex).Pfields(NewPIndex)
                                End If
                                MergedPList.Location(LocIndex).Participant(UnitIdIndex).Pfields(NewPIndex) = PartList(WhichScheme).Location(NewIndex).Participant(j).Pfields(HdrIndex)
                            Next
                        End If
                    Next
                Next
            End If
        Next
    End Function

    ''' <summary>
    ''' Copies at most one .ppt file from each session folder into Temp\Master, renaming it when a
    ''' file with that name is already there.
    ''' </summary>
    Public Function MergePPTs(ByVal SessionCount As Long, ByVal PPTIds() As String) As Boolean
        Dim PPTCount As Long, result As String, i As Integer, j As Integer, Dest As String, cnt As Integer
        Dim sFiles() As String
        PPTCount = 0
        For i = 1 To SessionCount
            sFiles = Directory.GetFiles(USERAPPDATA + "\Temp\" + CStr(i))
            For j = 0 To UBound(sFiles)
                ' The extension is everything from the last dot. It is compared upper-cased, so
                ' only an exact .ppt extension in any case matches, and .pptx does not.
                result = sFiles(j).Substring(sFiles(j).LastIndexOf("."))
                result = result.ToUpper
                If result = ".PPT" Then
                    If File.Exists(USERAPPDATA + "\Temp\Master\" + sFiles(j).Substring(sFiles(j).LastIndexOfAny("\/"))) Then
                        Dest = USERAPPDATA + "\Temp\Master\" + sFiles(j).Substring(sFiles(j).LastIndexOfAny("\/"))
                        cnt = 1
                        ' Dest is rebuilt from the original name on each pass, so numbers do not
                        ' pile up. Example: if deck.ppt and deck(1).ppt both exist, the copy
                        ' becomes deck(2).ppt.
                        While File.Exists(Dest)
                            Dest = USERAPPDATA + "\Temp\Master\" + sFiles(j).Substring(sFiles(j).LastIndexOfAny("\/"))
                            Dest = Dest.Insert(Dest.LastIndexOf("."), "(" & CStr(cnt) & ")")
                            cnt = cnt + 1
                        End While
                        File.Copy(sFiles(j), Dest)
                    Else
                        File.Copy(sFiles(j), USERAPPDATA + "\Temp\Master\" + sFiles(j).Substring(sFiles(j).LastIndexOfAny("\/")))
                    End If
                    ' DoEvents keeps the form responsive between copies. Exit For stops after the
                    ' first matching file in this session.
                    Application.DoEvents()
                    Exit For
                End If
            Next
            ' PPTCount is not changed inside the loop, so this early exit happens only when PPTIds
            ' is an empty array (UBound -1).
            If Not (PPTIds Is Nothing) AndAlso PPTCount > UBound(PPTIds) Then
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Checked: the category list is cleared and disabled, and the scheme list is enabled, refilled
    ''' and its first item selected. Unchecked: the four categories are restored, all checked, and
    ''' the scheme controls are cleared and disabled.
    ''' </summary>
    Private Sub ChkUseSchemes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkUseSchemes.CheckedChanged
        Dim i As Integer
        If ChkUseSchemes.Checked Then
            QnAView.Items.Clear()
            QnAView.Enabled = False
            SchemeView.Enabled = True
            ToolBar3.Enabled = True
            FillSchemes()
            SchemeView.Focus()
            If SchemeView.Items.Count > 0 Then
                SchemeView.Items(0).Selected = True
            End If
        Else
            QnAView.Enabled = True
            QnAView.Items.Clear()
            ' The item order matters: QnAView_ItemChecked reads items 0 to 3 by position.
            QnAView.Items.Add(DISPLAYTEXT("ChgStepQnA"))
            QnAView.Items.Add(DISPLAYTEXT("ChgStepPartInfo"))
            QnAView.Items.Add(DISPLAYTEXT("Resps"))
            QnAView.Items.Add(DISPLAYTEXT("ChgStepScores"))
            For i = 0 To QnAView.Items.Count - 1
                QnAView.Items(i).Checked = True
            Next
            SchemeView.Items.Clear()
            SchemeView.Enabled = False
            ToolBar3.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Lets the user pick one or more .tpx files, copies each into Export Schemes, then refreshes
    ''' SchemeView. Cancelling resets the cursor and returns without changes.
    ''' </summary>
    Private Sub LoadSchemes()
        Try
            OpenFileDialog1.Title = DISPLAYTEXT("LdSchemesTPExp")  'Open the TP Scheme(s)
            OpenFileDialog1.DefaultExt = ".tpx"

            OpenFileDialog1.Filter = DISPLAYTEXT("LdSchemesTPScheme") & " (*.tpx)|*.tpx" 'TP Scheme (*.tpx)|*.tpx"
            OpenFileDialog1.FilterIndex = 0
            OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(SpecialFolder.MyDocuments)
            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Cursor = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If
            Dim a() As String = OpenFileDialog1.FileNames
            Dim sSelected As String
            ' With one file, FileName and FileNames(0) are the same path. Either way, the stored
            ' name is the text after the last slash or backslash.
            If UBound(a) = 0 Then
                Dim sTest As String = OpenFileDialog1.FileName
                sTest = sTest.Substring(sTest.LastIndexOfAny("\/") + 1)
                CopyScheme(a(0), sTest)
                sSelected = OpenFileDialog1.FileName
            Else
                For i As Long = 0 To UBound(a)
                    Dim sTest As String = a(i)
                    sTest = sTest.Substring(sTest.LastIndexOfAny("\/") + 1)
                    CopyScheme(a(i), sTest)
                    If i = 1 Then
                        sSelected = a(i)
                    End If
                Next
            End If
            FillSchemes()

        Catch ex As Exception
            'If file not found just exit
            If Err.Number <> 32755 Then
                ' Errors are logged with their number and description. Only error number 32755
                ' leaves the method silently.
                LogNewEvent("LoadSchemes " & Err.Number & " - " & Err.Description)
            Else
                Exit Sub
            End If
            Err.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' Copies a scheme into Export Schemes under SchemeName. File.Copy needs that folder to exist,
    ''' and FillSchemes is what creates it.
    ''' </summary>
    Public Sub CopyScheme(ByVal SourcePath As String, ByVal SchemeName As String)
        If File.Exists(m_sMyDocs & "\Export Schemes\" & SchemeName) Then
            Dim bGoodFilename As Boolean
            bGoodFilename = True
            Dim sAT As String
            sAT = DISPLAYTEXT("CpySessCpyOf") & " " & SchemeName
            ' The localized copy-of prefix is added again until the name is free. Example: if
            ' A.tpx exists, the copy is "<prefix> A.tpx", or "<prefix> <prefix> A.tpx" if that
            ' also exists.
            While File.Exists(m_sMyDocs & "\Export Schemes\" & sAT)
                sAT = DISPLAYTEXT("CpySessCpyOf") & " " & sAT
            End While
            'Rename scheme.
            File.Copy(SourcePath, m_sMyDocs + "\Export Schemes\" & sAT, True)
        Else
            File.Copy(SourcePath, m_sMyDocs + "\Export Schemes\" & SchemeName, True)
        End If
        'Everything else will take care of itself (loading it in the scheme view)
    End Sub
    ''' <summary>
    ''' Recreates the Export Schemes folder if it is missing, then lists each .tpx file in it by
    ''' file name and creation time.
    ''' </summary>
    Private Sub FillSchemes()
        Dim a() As String, i As Integer, LsItem As System.Windows.Forms.ListViewItem
        SchemeView.Items.Clear()

        If Directory.Exists(m_sMyDocs + "\Export Schemes") = False Then
            Directory.CreateDirectory(m_sMyDocs + "\Export Schemes")
        End If

        a = Directory.GetFiles(m_sMyDocs + "\Export Schemes")
        For i = 0 To a.Length - 1
            ' The Contains check ensures a dot exists before LastIndexOf is used. The second test
            ' keeps only files whose final extension is exactly lowercase .tpx.
            If a(i).Contains(".tpx") = True Then
                If a(i).Substring(a(i).LastIndexOf(".")) = ".tpx" Then
                    LsItem = SchemeView.Items.Add(a(i).Substring(a(i).LastIndexOfAny("\/") + 1))
                    LsItem.SubItems.Add(Convert.ToString(File.GetCreationTime(a(i))))
                End If
            End If
        Next
        SchemeView.Refresh()
    End Sub

    ''' <summary>
    ''' When the first three categories are all unchecked, Scores (item 3) is unchecked too. With
    ''' fewer than four items, the indexing error is caught and ignored.
    ''' </summary>
    Private Sub QnAView_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles QnAView.ItemChecked
        Try
            If QnAView.Items(0).Checked = False Then
                If QnAView.Items(1).Checked = False Then
                    If QnAView.Items(2).Checked = False Then
                        QnAView.Items(3).Checked = False
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears all four m_tGoups flags, then sets one for each selected item. The flag is chosen by
    ''' the item text after its first character, which must equal Q, P, R or S exactly.
    ''' </summary>
    Private Sub QnAView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QnAView.SelectedIndexChanged
        Dim i As Integer
        'Go through each selected questionheader and
        'decide whether or not to keep q's or p's.
        m_tGoups.QnAInfo = False
        m_tGoups.ParInfo = False
        m_tGoups.ResInfo = False
        m_tGoups.Scores = False

        For i = 0 To QnAView.SelectedItems.Count - 1
            Dim sTemp As String, tempS As String
            sTemp = QnAView.SelectedItems(i).Text
            tempS = sTemp.Substring(1)
            ' Example: the text "1Q" gives "Q" and sets QnAInfo. The text "QnA" gives "nA", which
            ' sets nothing.
            If tempS = "Q" Then
                m_tGoups.QnAInfo = True
            ElseIf tempS = "P" Then
                m_tGoups.ParInfo = True
            ElseIf tempS = "R" Then
                m_tGoups.ResInfo = True
            ElseIf tempS = "S" Then
                m_tGoups.Scores = True
            End If
        Next
        ' Set even when no flag changed, because the selection itself counts as an edit.
        m_bChanged = True
    End Sub

End Class
