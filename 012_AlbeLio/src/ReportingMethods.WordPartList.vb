Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.Xml

Partial Public Module ReportingMethods

    ''' <summary>
    ''' The Word version of the participant list: title, session name and date, then one
    ''' tab-separated line per participant (device number, location, device ID and the list's
    ''' fields) under a bold header line. Bundled, the document is saved as Bundle\n.doc.
    ''' </summary>
    Public Sub WordPartList(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        Dim wdApp As Word.Application = New Word.Application
        Dim wdDoc As Word.Document
        Dim doc As New XmlDocument
        Dim Parti As ParticipantList
        Dim x, y, z As Integer

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Try
            doc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
        ' FillPartInfo fills Parti from the loaded session; the loops below pair Location(x) with
        ' LocIndex(x), and each participant's Pfields(z) with HeaderIndex(z).
        FillPartInfo(Parti, doc)
        ' With no participants, only a message is shown and no Word document is created.
        If Not Parti.HasParticipants Then
            MsgBox(DISPLAYTEXT("WdPListWarn"), MsgBoxStyle.Information, DISPLAYTEXT("WdPListTitle"))
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        wdDoc = wdApp.Documents.Add
        With wdDoc.Content
            .InsertAfter(DISPLAYTEXT("WdPListTitle") & vbNewLine & vbNewLine)
            .InsertAfter(DISPLAYTEXT("SessName") & ": " & m_sSessionName & vbNewLine)
            .InsertAfter(DISPLAYTEXT("Created") & ": " & Now.ToShortDateString() & " " & Now.ToShortTimeString() & vbNewLine & vbNewLine)
            ' The line starts with the three fixed columns that every participant row begins with.
            Dim sLine As String = DISPLAYTEXT("Dev#") & vbTab & DISPLAYTEXT("Loc") & vbTab & DISPLAYTEXT("DevID")
            ' The list's own Location, Device # and Device ID items are the three columns above.
            Dim sOwnCols() As String = {DISPLAYTEXT("Loc"), DISPLAYTEXT("Dev#"), DISPLAYTEXT("DevID")}
            ' Header items named like a fixed column are skipped so they do not print twice. For
            ' example, headers Loc, Name and Dev# give "Dev#, Loc, DevID, Name".
            For z = 0 To Parti.HeaderIndex.Count - 1
                If Array.IndexOf(sOwnCols, Parti.HeaderIndex(z)) = -1 Then sLine &= vbTab & Parti.HeaderIndex(z)
            Next
            .InsertAfter(sLine & vbNewLine)
            m_frmMain.PBar.Visible = True
            ' The progress bar counts locations, not participants. With three locations, Maximum
            ' is 3 and Value runs 1, 2, 3, so it never exceeds Maximum.
            m_frmMain.PBar.Maximum = UBound(Parti.Location) + 1
            For x = 0 To UBound(Parti.Location)
                m_frmMain.PBar.Value = x + 1
                Windows.Forms.Application.DoEvents()
                For y = 0 To UBound(Parti.Location(x).Participant)
                    ' The row order (UnitID, location name, ID) matches the fixed header columns
                    ' written above.
                    sLine = Parti.Location(x).Participant(y).UnitID & vbTab & Parti.LocIndex(x) & vbTab & Parti.Location(x).Participant(y).ID
                    For z = 0 To Parti.HeaderIndex.Count - 1
                        ' The same test as the header loop skips the same positions z, so each
                        ' remaining field stays under its own header.
                        If Array.IndexOf(sOwnCols, Parti.HeaderIndex(z)) = -1 Then sLine &= vbTab & Parti.Location(x).Participant(y).Pfields(z)
                    Next
                    .InsertAfter(sLine & vbNewLine)
                Next
            Next
        End With
        ' Paragraph 1 is the title and paragraph 6 is the column header line, after the blank
        ' line, session name, creation time and another blank line. These indexes follow the
        ' insert order above.
        wdDoc.Content.Paragraphs.Item(1).Range.Bold = True
        wdDoc.Content.Paragraphs.Item(6).Range.Bold = True

        With wdApp.ActiveDocument.CustomDocumentProperties
            .Add(DISPLAYTEXT("TurnRepType"), False, OfficeConst.msoPropertyTypeString, DISPLAYTEXT("PListName"))
        End With

        If Bundled = True Then
            ' The file is named after the current bundle number; marking it saved lets Close run
            ' without a prompt.
            wdApp.ActiveDocument.SaveAs(TPReportsOther.USERAPPDATA & "\Bundle\" & TPReportsOther.m_iReportBundNum & ".doc")
            wdApp.ActiveDocument.Saved = True
            wdApp.ActiveDocument.Close()
            wdApp.Quit()
        Else
            wdApp.Visible = True
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False
    End Sub

    ''' <summary>
    ''' Reads the ranking groups of Path\TPSession.xml (session/ranking/group) into RankInfo(1..n);
    ''' element 0 is left unused. True when the session holds at least one ranking.
    ''' </summary>
    Public Function GetRankingInfo(ByVal Path As String, ByRef RankInfo() As RankingInfo) As Boolean
        Dim doc As New XmlDocument
        Dim n, k As Integer
        Try
            doc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            Return False
        End Try
        ' The path is relative to the root element, so only groups under its ranking child are
        ' read.
        Dim oGroups As XmlNodeList = doc.DocumentElement.SelectNodes("ranking/group")
        ' ReDim to Count gives indexes 0 to Count, so the groups fill 1 to Count. With no groups
        ' only element 0 exists and the function returns False.
        ReDim RankInfo(oGroups.Count)
        For Each oGroup As XmlElement In oGroups
            n += 1
            RankInfo(n).RankID = oGroup.GetAttribute("id")
            ' Val gives 0 for a missing or non-numeric scale.
            RankInfo(n).AxisScale = Val(oGroup.GetAttribute("scale"))
            ' AxisTitles is also 1-based. Choose maps k of 1, 2 and 3 to xtitle, ytitle and
            ' ztitle, and a missing title becomes an empty string.
            ReDim RankInfo(n).AxisTitles(3)
            For k = 1 To 3
                Dim oTitle As XmlNode = oGroup.SelectSingleNode(Choose(k, "xtitle", "ytitle", "ztitle"))
                If oTitle Is Nothing Then
                    RankInfo(n).AxisTitles(k) = ""
                Else
                    RankInfo(n).AxisTitles(k) = oTitle.InnerText
                End If
            Next
            Dim oItems As XmlNodeList = oGroup.SelectNodes("items/item")
            RankInfo(n).RankItemsCount = oItems.Count
            ' RankItems is 1-based like RankInfo, which is why k is reset to 0 for each group.
            ReDim RankInfo(n).RankItems(oItems.Count)
            k = 0
            For Each oItem As XmlElement In oItems
                k += 1
                RankInfo(n).RankItems(k).Title = oItem.InnerText
                ' Element 0 is a placeholder, so AxisInfo(1 to 3) hold x, y and z. For example,
                ' x="2", no y and z="5" give {0, 2, 0, 5}.
                RankInfo(n).RankItems(k).AxisInfo = New Double() {0, Val(oItem.GetAttribute("x")), Val(oItem.GetAttribute("y")), Val(oItem.GetAttribute("z"))}
            Next
        Next
        ' n counts the groups read, so any group at all makes the result True.
        Return n > 0
    End Function

End Module
